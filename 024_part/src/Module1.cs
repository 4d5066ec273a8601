/*
 * Low-level helpers for figure data kept in raw memory and reached by byte offsets: 3D point
 * arithmetic on three consecutive doubles, copy, assign and clear wrappers for typed lists,
 * archive serialization of element buffers, and creation, cloning and field access for base, arc,
 * circle and dimension figures. The list routines here treat the int at offset 4 as the element
 * buffer pointer and the int at offset 8 as the element count, so they assume 32-bit addresses.
 * Each list serializer first handles the count, resizing the list on the load path, and then
 * passes the buffer and count to a chunked element serializer. Factory and clone routines allocate
 * a fixed-size block, clear three string-map fields at offset 0x54, pass the block to a per-type
 * routine, and release the block only if that routine throws.
 */
using System;

internal partial class Module1
{
    /// <summary>
    /// Stores x, y and z as doubles at offsets 0, 8 and 16, so a point takes 24 bytes, which is the
    /// element size SerializePoint3DElements uses. It returns o so the call can be used inline, as
    /// GetStartPoint and GetEndPoint do.
    /// </summary>
    internal static unsafe CMITC_FigPoint3D* CMITC_FigPoint3D_Construct(CMITC_FigPoint3D* o, double dx, double dy, double dz)
    {
        *(double*)o = dx;
        *(double*)((nint)o + 8) = dy;
        *(double*)((nint)o + 16) = dz;
        return o;
    }

    /// <summary>
    /// Same layout as Construct but returns nothing; RealInit and Arc2D_Reset use it to zero
    /// embedded centre points.
    /// </summary>
    internal static unsafe void CMITC_FigPoint3D_Set(CMITC_FigPoint3D* o, double dx, double dy, double dz)
    {
        *(double*)o = dx;
        *(double*)((nint)o + 8) = dy;
        *(double*)((nint)o + 16) = dz;
    }

    /// <summary>
    /// Tests each axis separately, and a difference equal to dTol still passes, so this is a
    /// per-axis box test, not a distance test: with tolerance 1, (0,0,0) and (0.9,0.9,0.9) compare
    /// equal although they are about 1.56 apart. Returns 1 only if all three axes pass.
    /// </summary>
    internal static unsafe int CMITC_FigPoint3D_IsEqual(CMITC_FigPoint3D* o, CMITC_FigPoint3D* Pt, double dTol)
    {
        if (Math.Abs(*(double*)o - *(double*)Pt) > dTol)
            return 0;
        if (Math.Abs(*(double*)((nint)o + 8) - *(double*)((nint)Pt + 8)) > dTol)
            return 0;
        if (Math.Abs(*(double*)((nint)o + 16) - *(double*)((nint)Pt + 16)) > dTol)
            return 0;
        return 1;
    }

    /// <summary>
    /// Each coordinate of p reads only the same axis of o and Pt before writing it, so p may alias
    /// either input. Each term is halved before adding: x values 2 and 6 give 1 + 3 = 4. Returns p.
    /// </summary>
    internal static unsafe CMITC_FigPoint3D* CMITC_FigPoint3D_MidPoint(CMITC_FigPoint3D* o, CMITC_FigPoint3D* p, CMITC_FigPoint3D* Pt)
    {
        *(double*)p = (*(double*)Pt) * 0.5 + (*(double*)o) * 0.5;
        *(double*)((nint)p + 8) = (*(double*)((nint)Pt + 8)) * 0.5 + (*(double*)((nint)o + 8)) * 0.5;
        *(double*)((nint)p + 16) = (*(double*)((nint)Pt + 16)) * 0.5 + (*(double*)((nint)o + 16)) * 0.5;
        return p;
    }

    internal static unsafe double CMITC_FigPoint3D_Distance(CMITC_FigPoint3D* o, CMITC_FigPoint3D* Pt)
    {
        double z;
        double y;

        double x = *(double*)o - *(double*)Pt;
        y = *(double*)((nint)o + 8) - *(double*)((nint)Pt + 8);
        z = *(double*)((nint)o + 16) - *(double*)((nint)Pt + 16);
        // Euclidean distance from the per-axis differences; for example (1,2,2) against the origin
        // gives sqrt(4 + 1 + 4) = 3.
        return Math.Sqrt(y * y + x * x + z * z);
    }

    internal static unsafe void CMITC_FigPointList_RemoveAll(CMITC_FigPointList* o)
    {
        // Calls xc with count 0 and -1, the same helper the point-list serializer calls with the
        // loaded count.
        xc((i*)o, 0, -1);
    }

    internal static unsafe CMITC_FigPointList* CMITC_FigPointList_Assign(CMITC_FigPointList* o, CMITC_FigPointList* data)
    {
        // Self-assignment is skipped and o is returned unchanged; the same guard appears in every
        // Assign and Copy below.
        if (o != data)
            uw((i*)o, (i*)data);
        return o;
    }

    internal static unsafe void CMITC_FigDblList_RemoveAll(CMITC_FigDblList* o)
    {
        // Calls wv with count 0 and -1; DblArray_Copy and DblList_Serialize call wv with a real
        // count.
        wv((j*)o, 0, -1);
    }

    internal static unsafe CMITC_FigDblList* CMITC_FigDblList_Assign(CMITC_FigDblList* o, CMITC_FigDblList* data)
    {
        if (o != data)
            CMITC_FigDblArray_Copy((j*)o, (j*)data);
        return o;
    }

    internal static unsafe void CMITC_FigHLineList_RemoveAll(CMITC_FigHLineList* o)
    {
        wq((k*)o, 0, -1);
    }

    internal static unsafe CMITC_FigHLineList* CMITC_FigHLineList_Assign(CMITC_FigHLineList* o, CMITC_FigHLineList* data)
    {
        if (o != data)
        {
            // Sizes o to data's count first. The destination buffer pointer at offset 4 is read
            // only after this call, so the copy targets the buffer o holds after wq returns.
            wq((k*)o, *(int*)((nint)data + 8), -1);
            // Copies through ack one 88-byte element at a time instead of copying the block as raw
            // bytes.
            CMITC_FigHLineArray_CopyElements((CMITC_FigHatchLine*)*(int*)((nint)o + 4), (CMITC_FigHatchLine*)*(int*)((nint)data + 4), *(int*)((nint)data + 8));
        }
        return o;
    }

    internal static unsafe void CMITC_FigHPattenMap_RemoveAll(CMITC_FigHPattenMap* o)
    {
        wn((l*)o);
    }

    internal static unsafe void CMITC_FigCStrMap_RemoveAll(CMITC_FigCStrMap* o)
    {
        wb((q*)o);
    }

    internal static unsafe CMITC_FigIDList* CMITC_FigIDList_Assign(CMITC_FigIDList* o, CMITC_FigIDList* data)
    {
        if (o != data)
            CMITC_FigIDList_Copy((s*)o, (s*)data);
        return o;
    }

    internal static unsafe void CMITC_FigIDList_RemoveAll(CMITC_FigIDList* o)
    {
        // Calls vr with count 0 and -1, the helper that IDList_Copy and IDList_Serialize call with
        // a real count.
        vr((s*)o, 0, -1);
    }

    internal static unsafe void CMITC_FigKeyMap_RemoveAll(CMITC_FigKeyMap* o)
    {
        vo((n*)o);
    }

    /// <summary>
    /// Copies a list of doubles: resizes o to the source count through wv, then copies the values
    /// one by one into o's buffer.
    /// </summary>
    internal static unsafe void CMITC_FigDblArray_Copy(j* o, j* src)
    {
        if (o != src)
        {
            wv(o, *(int*)((nint)src + 8), -1);
            double* ptr;
            double* ptr2;
            int num;
            // Count and both buffer pointers are read after the wv call, so the loop writes into
            // the buffer o holds after resizing.
            num = *(int*)((nint)src + 8);
            ptr2 = (double*)*(int*)((nint)src + 4);
            ptr = (double*)*(int*)((nint)o + 4);
            if (num != 0)
            {
                // Null buffers are rejected only when there is something to copy; an empty source
                // skips the check and the loop.
                if (ptr == null || ptr2 == null)
                    AfxThrowInvalidArgException();
                do
                {
                    num = num - 1;
                    *ptr = *ptr2;
                    ptr = (double*)((nint)ptr + 8);
                    ptr2 = (double*)((nint)ptr2 + 8);
                }
                while (num != 0);
            }
        }
    }

    /// <summary>
    /// Same steps as DblArray_Copy for 4-byte ints, with vr doing the resize.
    /// </summary>
    internal static unsafe void CMITC_FigIDList_Copy(s* o, s* src)
    {
        if (o != src)
        {
            vr(o, *(int*)((nint)src + 8), -1);
            int* ptr;
            int* ptr2;
            int num;
            num = *(int*)((nint)src + 8);
            ptr2 = (int*)*(int*)((nint)src + 4);
            ptr = (int*)*(int*)((nint)o + 4);
            if (num != 0)
            {
                if (ptr == null || ptr2 == null)
                    AfxThrowInvalidArgException();
                do
                {
                    num = num - 1;
                    *ptr = *ptr2;
                    ptr = (int*)((nint)ptr + 4);
                    ptr2 = (int*)((nint)ptr2 + 4);
                }
                while (num != 0);
            }
        }
    }

    /// <summary>
    /// Copies nCount 88-byte hatch lines through ack. A zero count returns without checking the
    /// pointers.
    /// </summary>
    internal static unsafe void CMITC_FigHLineArray_CopyElements(CMITC_FigHatchLine* pDest, CMITC_FigHatchLine* pSrc, int nCount)
    {
        if (nCount != 0)
        {
            if (pDest == null || pSrc == null)
                AfxThrowInvalidArgException();
            // The distance between the buffers is computed once and added to each source address:
            // with pDest 0x2000 and pSrc 0x1000 the offset is 0x1000, so the second source 0x1058
            // maps to destination 0x2058.
            int offset = (int)((nint)pDest - (nint)pSrc);
            do
            {
                nCount = nCount - 1;
                ack((CMITC_FigHatchLine*)(offset + (nint)pSrc), pSrc);
                pSrc = (CMITC_FigHatchLine*)((nint)pSrc + 88);
            }
            while (nCount != 0);
        }
    }

    /// <summary>
    /// Transfers nCount 4-byte values between the archive and a buffer in chunks. The bgf path
    /// passes the bytes on; the bgg path must return exactly the requested byte count.
    /// </summary>
    internal static unsafe void SerializeUIntElements(CArchive* ar, uint* pElements, int nCount)
    {
        if ((nCount != 0) && (pElements == null))
            AfxThrowInvalidArgException();
        // 536870911 × 4 = 2147483644, so one chunk's byte count never exceeds int.MaxValue.
        const uint maxChunk = 536870911u;
        // Bit 0 of the int at offset 24 of the archive picks the path: clear selects bgf, set
        // selects bgg.
        bool isStoring = (*(int*)((nint)ar + 24) & 1) == 0;
        // A zero count makes the loop run no times, so an empty list transfers nothing.
        uint remaining = (uint)nCount;
        byte* cursor = (byte*)pElements;
        while (remaining > 0u)
        {
            // For example, 10 elements make a single chunk of 40 bytes; only counts of 536870911
            // or more are split.
            uint chunk = remaining >= maxChunk ? maxChunk : remaining;
            uint bytes = chunk * 4u;
            if (isStoring)
            {
                bgf(ar, (void*)cursor, bytes);
            }
            else if (bgg(ar, (void*)cursor, bytes) != bytes)
            {
                // A short transfer on the bgg path raises an archive exception with cause 3 before
                // the cursor moves.
                AfxThrowArchiveException(3, 0);
                return;
            }
            remaining -= chunk;
            cursor += bytes;
        }
    }

    /// <summary>
    /// Identical to SerializeUIntElements except for the pointer type of the buffer.
    /// </summary>
    internal static unsafe void SerializeIntElements(CArchive* ar, int* pElements, int nCount)
    {
        if ((nCount != 0) && (pElements == null))
            AfxThrowInvalidArgException();
        const uint maxChunk = 536870911u;
        bool isStoring = (*(int*)((nint)ar + 24) & 1) == 0;
        uint remaining = (uint)nCount;
        byte* cursor = (byte*)pElements;
        while (remaining > 0u)
        {
            uint chunk = remaining >= maxChunk ? maxChunk : remaining;
            uint bytes = chunk * 4u;
            if (isStoring)
            {
                bgf(ar, (void*)cursor, bytes);
            }
            else if (bgg(ar, (void*)cursor, bytes) != bytes)
            {
                AfxThrowArchiveException(3, 0);
                return;
            }
            remaining -= chunk;
            cursor += bytes;
        }
    }

    /// <summary>
    /// Handles the count first and then the values. On the bgc path the current count is passed;
    /// otherwise the count from bgd resizes the list through vr.
    /// </summary>
    internal static unsafe void CMITC_FigIDList_Serialize(s* o, CArchive* ar)
    {
        if ((*(int*)((nint)ar + 24) & 1) == 0)
        {
            bgc(ar, (uint)(*(int*)((nint)o + 8)));
        }
        else
        {
            uint num = bgd(ar);
            vr(o, (int)num, -1);
        }
        // Buffer pointer and count are read after the resize, so on load the elements go into
        // storage sized to the count just read.
        SerializeIntElements(ar, (int*)*(int*)((nint)o + 4), *(int*)((nint)o + 8));
    }

    /// <summary>
    /// Clears the buffer pointer at offset 4, so the list no longer refers to its element storage.
    /// </summary>
    internal static unsafe void CMITC_FigHLineList_DetachData(CMITC_FigHLineList* o, uint flags)
    {
        *(int*)((nint)o + 4) = 0;
    }

    /// <summary>
    /// Clears the pointer-sized field at offset 0xc of the pattern.
    /// </summary>
    internal static unsafe void CMITC_FigHatchPatten_DetachData(CMITC_FigHatchPatten* o, uint flags)
    {
        *(int*)((nint)o + 0xc) = 0;
    }

    /// <summary>
    /// Pattern elements are 28 bytes; 76695844 × 28 = 2147483632 keeps each chunk within
    /// int.MaxValue.
    /// </summary>
    internal static unsafe void SerializeHatchPattenElements(CArchive* ar, CMITC_FigHatchPatten* pElements, int nCount)
    {
        if ((nCount != 0) && (pElements == null))
            AfxThrowInvalidArgException();
        const uint maxChunk = 76695844u;
        bool isStoring = (*(int*)((nint)ar + 24) & 1) == 0;
        uint remaining = (uint)nCount;
        byte* cursor = (byte*)pElements;
        while (remaining > 0u)
        {
            uint chunk = remaining >= maxChunk ? maxChunk : remaining;
            uint bytes = chunk * 28u;
            if (isStoring)
            {
                bgf(ar, (void*)cursor, bytes);
            }
            else if (bgg(ar, (void*)cursor, bytes) != bytes)
            {
                AfxThrowArchiveException(3, 0);
                return;
            }
            remaining -= chunk;
            cursor += bytes;
        }
    }

    /// <summary>
    /// Both pointers must be non-null. The second argument holds a string pointer stored as a
    /// 32-bit int. Returns 1 when bfx returns 0 for the pair and 0 otherwise.
    /// </summary>
    internal static unsafe int CompareStringElements(ATL.m* pElement1, char** pElement2)
    {
        if (pElement1 == null || pElement2 == null)
            AfxThrowInvalidArgException();
        char* ptr = (char*)*(int*)pElement2;
        return (byte)(bfx(pElement1, ptr) == 0 ? 1 : 0);
    }

    /// <summary>
    /// Hatch lines are 88 bytes, matching the stride in CopyElements; 24403223 × 88 = 2147483624
    /// keeps each chunk within int.MaxValue.
    /// </summary>
    internal static unsafe void SerializeHatchLineElements(CArchive* ar, CMITC_FigHatchLine* pElements, int nCount)
    {
        if ((nCount != 0) && (pElements == null))
            AfxThrowInvalidArgException();
        const uint maxChunk = 24403223u;
        bool isStoring = (*(int*)((nint)ar + 24) & 1) == 0;
        uint remaining = (uint)nCount;
        byte* cursor = (byte*)pElements;
        while (remaining > 0u)
        {
            uint chunk = remaining >= maxChunk ? maxChunk : remaining;
            uint bytes = chunk * 88u;
            if (isStoring)
            {
                bgf(ar, (void*)cursor, bytes);
            }
            else if (bgg(ar, (void*)cursor, bytes) != bytes)
            {
                AfxThrowArchiveException(3, 0);
                return;
            }
            remaining -= chunk;
            cursor += bytes;
        }
    }

    /// <summary>
    /// Same count-then-elements order as IDList_Serialize, with wq doing the resize on load.
    /// </summary>
    internal static unsafe void CMITC_FigHLineList_Serialize(k* o, CArchive* ar)
    {
        if ((*(int*)((nint)ar + 24) & 1) == 0)
        {
            bgc(ar, (uint)(*(int*)((nint)o + 8)));
        }
        else
        {
            uint num = bgd(ar);
            wq(o, (int)num, -1);
        }
        SerializeHatchLineElements(ar, (CMITC_FigHatchLine*)*(int*)((nint)o + 4), *(int*)((nint)o + 8));
    }

    /// <summary>
    /// Doubles are 8 bytes; 268435455 × 8 = 2147483640 keeps each chunk within int.MaxValue.
    /// </summary>
    internal static unsafe void SerializeDoubleElements(CArchive* ar, double* pElements, int nCount)
    {
        if ((nCount != 0) && (pElements == null))
            AfxThrowInvalidArgException();
        const uint maxChunk = 268435455u;
        bool isStoring = (*(int*)((nint)ar + 24) & 1) == 0;
        uint remaining = (uint)nCount;
        byte* cursor = (byte*)pElements;
        while (remaining > 0u)
        {
            uint chunk = remaining >= maxChunk ? maxChunk : remaining;
            uint bytes = chunk * 8u;
            if (isStoring)
            {
                bgf(ar, (void*)cursor, bytes);
            }
            else if (bgg(ar, (void*)cursor, bytes) != bytes)
            {
                AfxThrowArchiveException(3, 0);
                return;
            }
            remaining -= chunk;
            cursor += bytes;
        }
    }

    /// <summary>
    /// Count first, then values; wv resizes the list on load before the buffer pointer is read
    /// again.
    /// </summary>
    internal static unsafe void CMITC_FigDblList_Serialize(j* o, CArchive* ar)
    {
        if ((*(int*)((nint)ar + 24) & 1) == 0)
        {
            bgc(ar, (uint)(*(int*)((nint)o + 8)));
        }
        else
        {
            uint num = bgd(ar);
            wv(o, (int)num, -1);
        }
        SerializeDoubleElements(ar, (double*)*(int*)((nint)o + 4), *(int*)((nint)o + 8));
    }

    /// <summary>
    /// Passed as the cleanup callback to ___CxxCallUnwindDelDtor by every factory and clone below.
    /// </summary>
    internal static unsafe void DeleteMemory(void* p)
    {
        delete(p);
    }

    internal static unsafe void CObject_Serialize(CObject* o, CArchive* ar)
    {
    }

    internal static unsafe void delete(void* pointer, void* place)
    {
    }

    /// <summary>
    /// Points are 24 bytes, as in Construct; 89478485 × 24 = 2147483640 keeps each chunk within
    /// int.MaxValue.
    /// </summary>
    internal static unsafe void SerializePoint3DElements(CArchive* ar, CMITC_FigPoint3D* pElements, int nCount)
    {
        if ((nCount != 0) && (pElements == null))
            AfxThrowInvalidArgException();
        const uint maxChunk = 89478485u;
        bool isStoring = (*(int*)((nint)ar + 24) & 1) == 0;
        uint remaining = (uint)nCount;
        byte* cursor = (byte*)pElements;
        while (remaining > 0u)
        {
            uint chunk = remaining >= maxChunk ? maxChunk : remaining;
            uint bytes = chunk * 24u;
            if (isStoring)
            {
                bgf(ar, (void*)cursor, bytes);
            }
            else if (bgg(ar, (void*)cursor, bytes) != bytes)
            {
                AfxThrowArchiveException(3, 0);
                return;
            }
            remaining -= chunk;
            cursor += bytes;
        }
    }

    /// <summary>
    /// Count first, then points; xc resizes the list on load before the buffer and count are
    /// re-read.
    /// </summary>
    internal static unsafe void CMITC_FigPointList_Serialize(i* o, CArchive* ar)
    {
        if ((*(int*)((nint)ar + 24) & 1) == 0)
        {
            bgc(ar, (uint)(*(int*)((nint)o + 8)));
        }
        else
        {
            uint num = bgd(ar);
            xc(o, (int)num, -1);
        }
        SerializePoint3DElements(ar, (CMITC_FigPoint3D*)*(int*)((nint)o + 4), *(int*)((nint)o + 8));
    }

    internal static unsafe void CObject_AssertValid(CObject* o)
    {
    }

    internal static unsafe void CObject_Dump(CObject* o, CDumpContext* dc)
    {
    }

    internal static unsafe void CObject_Destruct(CObject* o)
    {
    }

    /// <summary>
    /// Arc2D layout: centre point at offset 8, radius at 0x20, start angle at 40 (0x28), sweep at
    /// 0x30.
    /// </summary>
    internal static unsafe void CMITC_Arc2D_Reset(CMITC_Arc2D* o)
    {
        CMITC_FigPoint3D_Set((CMITC_FigPoint3D*)((nint)o + 8), 0, 0, 0);
        *(double*)((nint)o + 0x20) = 0;
        *(double*)((nint)o + 40) = 0;
        *(double*)((nint)o + 0x30) = 0;
    }

    internal static unsafe void CMITC_Arc2D_SetRadius(CMITC_Arc2D* o, double dR)
    {
        *(double*)((nint)o + 0x20) = dR;
    }

    internal static unsafe void CMITC_Arc2D_SetStartAngle(CMITC_Arc2D* o, double dVal)
    {
        *(double*)((nint)o + 40) = dVal;
    }

    internal static unsafe void CMITC_Arc2D_SetSweepAngle(CMITC_Arc2D* o, double dVal)
    {
        *(double*)((nint)o + 0x30) = dVal;
    }

    internal static unsafe double CMITC_Arc2D_GetRadius(CMITC_Arc2D* o)
    {
        return *(double*)((nint)o + 0x20);
    }

    internal static unsafe double CMITC_Arc2D_GetStartAngle(CMITC_Arc2D* o)
    {
        return *(double*)((nint)o + 40);
    }

    internal static unsafe double CMITC_Arc2D_GetSweepAngle(CMITC_Arc2D* o)
    {
        return *(double*)((nint)o + 0x30);
    }

    /// <summary>
    /// End angle is not stored; it is start plus sweep.
    /// </summary>
    internal static unsafe double CMITC_Arc2D_GetEndAngle(CMITC_Arc2D* o)
    {
        return *(double*)((nint)o + 0x30) + *(double*)((nint)o + 40);
    }

    /// <summary>
    /// Stores the end as a sweep relative to the current start, so set the start first. With start
    /// 1 and end 3 the sweep becomes 2, and a later SetStartAngle(2) makes GetEndAngle return 4.
    /// </summary>
    internal static unsafe void CMITC_Arc2D_SetEndAngle(CMITC_Arc2D* o, double dVal)
    {
        *(double*)((nint)o + 0x30) = dVal - *(double*)((nint)o + 40);
    }

    /// <summary>
    /// Allocates 0x100 bytes, returns null if allocation fails, and otherwise returns what yc gives
    /// back for the block.
    /// </summary>
    internal static unsafe CObject* CMITC_FigArc_CreateObject()
    {
        CMITC_FigArc* o = (CMITC_FigArc*)@new(0x100u);
        bool flag = false;
        CMITC_FigArc* arcPtr;
        try
        {
            if (o != null)
            {
                // These three string-map fields are zeroed before yc runs; the DetachStrMap
                // routines clear the same offsets.
                CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)o + 0x54);
                *(int*)((nint)strMap + 4) = 0;
                *(int*)((nint)strMap + 16) = 0;
                *(int*)((nint)strMap + 20) = 0;
                arcPtr = yc(o);
            }
            else
            {
                arcPtr = null;
            }
            // Set only after yc returns normally, so the finally block can tell whether an
            // exception escaped.
            flag = true;
        }
        finally
        {
            if (!flag)
            {
                // The block is released only on the exception path; on success ownership passes to
                // the caller.
                ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&DeleteMemory), (void*)o);
            }
        }
        return (CObject*)arcPtr;
    }

    internal static unsafe CRuntimeClass* CMITC_FigArc_GetRuntimeClass()
    {
        return zk();
    }

    /// <summary>
    /// Calls zn on the base part, then zeroes the centre at 0x70, start angle 0x88, sweep 0x90 and
    /// radius 0x98, and calls acg on the hatch part at offset 160.
    /// </summary>
    internal static unsafe void CMITC_FigArc_RealInit(CMITC_FigArc* o)
    {
        zn((CMITC_FigBase*)o);
        CMITC_FigPoint3D_Set((CMITC_FigPoint3D*)((nint)o + 0x70), 0, 0, 0);
        *(double*)((nint)o + 0x88) = 0;
        *(double*)((nint)o + 0x90) = 0;
        *(double*)((nint)o + 0x98) = 0;
        acg((CMITC_FigHatch*)((nint)o + 160));
    }

    /// <summary>
    /// A radius below 1e-6 (zero or negative included) or a sweep whose magnitude is below 1e-6
    /// makes the arc invalid; for example radius 5 and sweep -0.5 is valid.
    /// </summary>
    internal static unsafe int CMITC_FigArc_IsValid(CMITC_FigArc* o)
    {
        if (*(double*)((nint)o + 0x98) < 1E-06)
        {
            return 0;
        }
        if (Math.Abs(*(double*)((nint)o + 0x90)) < 1E-06)
        {
            return 0;
        }
        return 1;
    }

    internal static unsafe double CMITC_FigArc_GetRadius(CMITC_FigArc* o)
    {
        return *(double*)((nint)o + 0x98);
    }

    internal static unsafe CMITC_FigPoint3D* CMITC_FigArc_GetStartPoint(CMITC_FigArc* o, CMITC_FigPoint3D* p)
    {
        CMITC_FigPoint3D_Construct(p, 0, 0, 0);
        return p;
    }

    internal static unsafe CMITC_FigPoint3D* CMITC_FigArc_GetEndPoint(CMITC_FigArc* o, CMITC_FigPoint3D* p)
    {
        CMITC_FigPoint3D_Construct(p, 0, 0, 0);
        return p;
    }

    internal static unsafe int CMITC_FigArc_IsSweepPositive(CMITC_FigArc* o)
    {
        // Offset 144 is the sweep field (0x90); a sweep of 1e-7 counts as not positive.
        return (*(double*)((nint)o + 144) > 1E-06 ? 1 : 0);
    }

    /// <summary>
    /// Follows the same allocate, clear, construct and release-on-throw steps as CreateObject, but
    /// passes the source arc to yc as well.
    /// </summary>
    internal static unsafe CMITC_FigBase* CMITC_FigArc_Clone(CMITC_FigArc* o)
    {
        CMITC_FigArc* arcPtr = (CMITC_FigArc*)@new(0x100u);
        bool flag = false;
        CMITC_FigArc* arcPtr3;
        try
        {
            if (arcPtr != null)
            {
                CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)arcPtr + 0x54);
                *(int*)((nint)strMap + 4) = 0;
                *(int*)((nint)strMap + 16) = 0;
                *(int*)((nint)strMap + 20) = 0;
                arcPtr3 = yc(arcPtr, o);
            }
            else
            {
                arcPtr3 = null;
            }
            flag = true;
        }
        finally
        {
            if (!flag)
            {
                ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&DeleteMemory), (void*)arcPtr);
            }
        }
        return (CMITC_FigBase*)arcPtr3;
    }

    internal static unsafe double CMITC_FigArc_GetEndAngle(CMITC_FigArc* o)
    {
        // End angle is derived as sweep plus start, as in the Arc2D version.
        return *(double*)((nint)o + 0x90) + *(double*)((nint)o + 0x88);
    }

    internal static unsafe double CMITC_FigArc_GetStartAngle(CMITC_FigArc* o)
    {
        return *(double*)((nint)o + 0x88);
    }

    internal static unsafe double CMITC_FigArc_GetSweepAngle(CMITC_FigArc* o)
    {
        return *(double*)((nint)o + 0x90);
    }

    internal static unsafe void CMITC_FigArc_SetRadius(CMITC_FigArc* o, double dRadius)
    {
        *(double*)((nint)o + 0x98) = dRadius;
    }

    /// <summary>
    /// When bHuDu is 0 the value is treated as degrees and converted: 90 becomes 90 × 3.1415926 /
    /// 180 = 1.5707963. Any other value stores the input unchanged.
    /// </summary>
    internal static unsafe void CMITC_FigArc_SetStartAngle(CMITC_FigArc* o, double dAngleS, int bHuDu)
    {
        if (bHuDu == 0)
        {
            dAngleS = (dAngleS * 3.1415926) / 180;
        }
        *(double*)((nint)o + 0x88) = dAngleS;
    }

    internal static unsafe void CMITC_FigArc_SetSweepAngle(CMITC_FigArc* o, double dAngleS, int bHuDu)
    {
        if (bHuDu == 0)
        {
            dAngleS = (dAngleS * 3.1415926) / 180;
        }
        *(double*)((nint)o + 0x90) = dAngleS;
    }

    /// <summary>
    /// The converted end is turned into a sweep by subtracting the start already stored at 0x88, so
    /// the start must be set first. For example, start 0.5 and end 2.0 in radians give a sweep of
    /// 1.5.
    /// </summary>
    internal static unsafe void CMITC_FigArc_SetEndAngle(CMITC_FigArc* o, double dAngleS, int bHuDu)
    {
        if (bHuDu == 0)
        {
            dAngleS = (dAngleS * 3.1415926) / 180;
        }
        *(double*)((nint)o + 0x90) = dAngleS - *(double*)((nint)o + 0x88);
    }

    internal static unsafe BELSAZO_FigType CMITC_FigArc_GetFigType(CMITC_FigArc* o)
    {
        return BELSAZO_FigType.Arc;
    }

    internal static unsafe BELSAZO_FigType CMITC_FigBase_GetFigType(CMITC_FigBase* o)
    {
        return BELSAZO_FigType.Base;
    }

    /// <summary>
    /// Clears the same three fields that the factories zero before construction.
    /// </summary>
    internal static unsafe void CMITC_FigCStrMap_DetachData(CMITC_FigCStrMap* o, uint flags)
    {
        *(int*)((nint)o + 4) = 0;
        *(int*)((nint)o + 0x10) = 0;
        *(int*)((nint)o + 20) = 0;
    }

    /// <summary>
    /// The string map lives at offset 0x54 of every figure type here, so the Base, Arc and Circle
    /// versions clear identical addresses.
    /// </summary>
    internal static unsafe void CMITC_FigBase_DetachStrMap(CMITC_FigBase* o, uint flags)
    {
        *(int*)((nint)o + 0x54 + 4) = 0;
        *(int*)((nint)o + 0x54 + 16) = 0;
        *(int*)((nint)o + 0x54 + 20) = 0;
    }

    internal static unsafe void CMITC_FigArc_DetachStrMap(CMITC_FigArc* o, uint flags)
    {
        *(int*)((nint)o + 0x54 + 4) = 0;
        *(int*)((nint)o + 0x54 + 16) = 0;
        *(int*)((nint)o + 0x54 + 20) = 0;
    }

    /// <summary>
    /// A base figure is 0x70 bytes; the arc and circle fields start at that offset. Uses the same
    /// release-on-throw steps as the arc factory, with zm in place of yc.
    /// </summary>
    internal static unsafe CObject* CMITC_FigBase_CreateObject()
    {
        CMITC_FigBase* o = (CMITC_FigBase*)@new(0x70u);
        bool flag = false;
        CMITC_FigBase* basePtr;
        try
        {
            if (o != null)
            {
                CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)o + 0x54);
                *(int*)((nint)strMap + 4) = 0;
                *(int*)((nint)strMap + 16) = 0;
                *(int*)((nint)strMap + 20) = 0;
                basePtr = zm(o);
            }
            else
            {
                basePtr = null;
            }
            flag = true;
        }
        finally
        {
            if (!flag)
            {
                ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&DeleteMemory), (void*)o);
            }
        }
        return (CObject*)basePtr;
    }

    internal static unsafe CRuntimeClass* CMITC_FigBase_GetRuntimeClass()
    {
        return bgi();
    }

    internal static unsafe int CMITC_FigBase_GetFigAccessFlag(CMITC_FigBase* o)
    {
        // Returns 0 only when the int at offset 0x34 equals 2; any other value yields 1.
        return (*(int*)((nint)o + 0x34) == 2) ? 0 : 1;
    }

    internal static unsafe int CMITC_FigBase_GetFigSelectFlag(CMITC_FigBase* o)
    {
        return 1;
    }

    /// <summary>
    /// Clone counterpart of CreateObject: zm receives both the new block and the source.
    /// </summary>
    internal static unsafe CMITC_FigBase* CMITC_FigBase_Clone(CMITC_FigBase* o)
    {
        CMITC_FigBase* basePtr = (CMITC_FigBase*)@new(0x70u);
        bool flag = false;
        CMITC_FigBase* basePtr3;
        try
        {
            if (basePtr != null)
            {
                CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)basePtr + 0x54);
                *(int*)((nint)strMap + 4) = 0;
                *(int*)((nint)strMap + 16) = 0;
                *(int*)((nint)strMap + 20) = 0;
                basePtr3 = zm(basePtr, o);
            }
            else
            {
                basePtr3 = null;
            }
            flag = true;
        }
        finally
        {
            if (!flag)
            {
                ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&DeleteMemory), (void*)basePtr);
            }
        }
        return basePtr3;
    }

    internal static unsafe int CMITC_FigSet_GetCount(CMITC_FigSet* o)
    {
        // The count for this set is at offset 12, unlike the list types, which keep it at 8.
        return *(int*)((nint)o + 12);
    }

    internal static unsafe CMITC_FigGroup* CMITC_FigGroup_Copy(CMITC_FigGroup* o, CMITC_FigGroup* data)
    {
        if (o != data)
        {
            // Copies the fields at offsets 4 and 12 through bft, the int at 8 directly, and the
            // set at 16 through zt; self-copy is skipped.
            bft((ATL.m*)((nint)o + 4), (ATL.m*)((nint)data + 4));
            *(int*)((nint)o + 8) = *(int*)((nint)data + 8);
            bft((ATL.m*)((nint)o + 12), (ATL.m*)((nint)data + 12));
            zt((CMITC_FigSet*)((nint)o + 16), (CMITC_FigSet*)((nint)data + 16));
        }
        return o;
    }

    /// <summary>
    /// Elements are 4-byte pointers, and the pointer values themselves go through bgf or bgg as raw
    /// bytes; 536870911 × 4 = 2147483644.
    /// </summary>
    internal static unsafe void CMITC_FigBaseArray_SerializePtr(CArchive* ar, CMITC_FigBase** pElements, int nCount)
    {
        if ((nCount != 0) && (pElements == null))
            AfxThrowInvalidArgException();
        const uint maxChunk = 536870911u;
        bool isStoring = (*(int*)((nint)ar + 24) & 1) == 0;
        uint remaining = (uint)nCount;
        byte* cursor = (byte*)pElements;
        while (remaining > 0u)
        {
            uint chunk = remaining >= maxChunk ? maxChunk : remaining;
            uint bytes = chunk * 4u;
            if (isStoring)
            {
                bgf(ar, (void*)cursor, bytes);
            }
            else if (bgg(ar, (void*)cursor, bytes) != bytes)
            {
                AfxThrowArchiveException(3, 0);
                return;
            }
            remaining -= chunk;
            cursor += bytes;
        }
    }

    /// <summary>
    /// Count first, resized through aam on load, then the pointer buffer is re-read and passed to
    /// CMITC_FigBaseArray_SerializePtr.
    /// </summary>
    internal static unsafe void CMITC_FigGroup_SerializeArray(ay* o, CArchive* ar)
    {
        if ((*(int*)((nint)ar + 24) & 1) == 0)
        {
            bgc(ar, (uint)(*(int*)((nint)o + 8)));
        }
        else
        {
            uint num = bgd(ar);
            aam(o, (int)num, -1);
        }
        CMITC_FigBaseArray_SerializePtr(ar, (CMITC_FigBase**)*(int*)((nint)o + 4), *(int*)((nint)o + 8));
    }

    /// <summary>
    /// A circle is 240 bytes; the steps match the arc factory, with aau building the object.
    /// </summary>
    internal static unsafe CObject* CMITC_FigCircle_CreateObject()
    {
        CMITC_FigCircle* o = (CMITC_FigCircle*)@new(240u);
        bool flag = false;
        CMITC_FigCircle* figPtr;
        try
        {
            if (o != null)
            {
                CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)o + 0x54);
                *(int*)((nint)strMap + 4) = 0;
                *(int*)((nint)strMap + 16) = 0;
                *(int*)((nint)strMap + 20) = 0;
                figPtr = aau(o);
            }
            else
            {
                figPtr = null;
            }
            flag = true;
        }
        finally
        {
            if (!flag)
            {
                ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&DeleteMemory), (void*)o);
            }
        }
        return (CObject*)figPtr;
    }

    internal static unsafe CRuntimeClass* CMITC_FigCircle_GetRuntimeClass()
    {
        return zk();
    }

    /// <summary>
    /// Calls zn on the base part, zeroes the radius at 0x88 and the centre at 0x70, then calls acg
    /// on the hatch part at 0x90.
    /// </summary>
    internal static unsafe void CMITC_FigCircle_RealInit(CMITC_FigCircle* o)
    {
        zn((CMITC_FigBase*)o);
        *(double*)((nint)o + 0x88) = 0;
        CMITC_FigPoint3D_Set((CMITC_FigPoint3D*)((nint)o + 0x70), 0, 0, 0);
        acg((CMITC_FigHatch*)((nint)o + 0x90));
    }

    /// <summary>
    /// Only the radius is checked: any value below 1e-6, including negative values, is invalid.
    /// </summary>
    internal static unsafe int CMITC_FigCircle_IsValid(CMITC_FigCircle* o)
    {
        if (*(double*)((nint)o + 0x88) < 1E-06)
        {
            return 0;
        }
        return 1;
    }

    /// <summary>
    /// Same as CircleCreateObject, but aau also receives the source circle.
    /// </summary>
    internal static unsafe CMITC_FigBase* CMITC_FigCircle_Clone(CMITC_FigCircle* o)
    {
        CMITC_FigCircle* figPtr = (CMITC_FigCircle*)@new(240u);
        bool flag = false;
        CMITC_FigCircle* figPtr3;
        try
        {
            if (figPtr != null)
            {
                CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)figPtr + 0x54);
                *(int*)((nint)strMap + 4) = 0;
                *(int*)((nint)strMap + 16) = 0;
                *(int*)((nint)strMap + 20) = 0;
                figPtr3 = aau(figPtr, o);
            }
            else
            {
                figPtr3 = null;
            }
            flag = true;
        }
        finally
        {
            if (!flag)
            {
                ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&DeleteMemory), (void*)figPtr);
            }
        }
        return (CMITC_FigBase*)figPtr3;
    }

    internal static unsafe BELSAZO_FigType CMITC_FigCircle_GetFigType(CMITC_FigCircle* o)
    {
        return BELSAZO_FigType.Circle;
    }

    internal static unsafe void CMITC_FigCircle_DetachStrMap(CMITC_FigCircle* o, uint flags)
    {
        *(int*)((nint)o + 0x54 + 4) = 0;
        *(int*)((nint)o + 0x54 + 16) = 0;
        *(int*)((nint)o + 0x54 + 20) = 0;
    }

    /// <summary>
    /// A dimension is 280 bytes; the steps match the other factories, with abh building the object.
    /// </summary>
    internal static unsafe CObject* CMITC_FigDim_CreateObject()
    {
        CMITC_FigDim* o = (CMITC_FigDim*)@new(280u);
        bool flag = false;
        CMITC_FigDim* dimPtr;
        try
        {
            if (o != null)
            {
                CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)o + 0x54);
                *(int*)((nint)strMap + 4) = 0;
                *(int*)((nint)strMap + 16) = 0;
                *(int*)((nint)strMap + 20) = 0;
                dimPtr = abh(o);
            }
            else
            {
                dimPtr = null;
            }
            flag = true;
        }
        finally
        {
            if (!flag)
            {
                ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&DeleteMemory), (void*)o);
            }
        }
        return (CObject*)dimPtr;
    }

    internal static unsafe CRuntimeClass* CMITC_FigDim_GetRuntimeClass()
    {
        return zk();
    }

    internal static unsafe int CMITC_FigDim_GetFigSelectFlag(CMITC_FigDim* o)
    {
        return 1;
    }

    /// <summary>
    /// Same allocate, clear, construct and release-on-throw steps, with abh receiving the new block
    /// and the source.
    /// </summary>
    internal static unsafe CMITC_FigBase* CMITC_FigDim_Clone(CMITC_FigDim* o)
    {
        CMITC_FigDim* dimPtr = (CMITC_FigDim*)@new(280u);
        bool flag = false;
        CMITC_FigDim* dimPtr3;
        try
        {
            if (dimPtr != null)
            {
                CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)dimPtr + 0x54);
                *(int*)((nint)strMap + 4) = 0;
                *(int*)((nint)strMap + 16) = 0;
                *(int*)((nint)strMap + 20) = 0;
                dimPtr3 = abh(dimPtr, o);
            }
            else
            {
                dimPtr3 = null;
            }
            flag = true;
        }
        finally
        {
            if (!flag)
            {
                ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&DeleteMemory), (void*)dimPtr);
            }
        }
        return (CMITC_FigBase*)dimPtr3;
    }

    internal static unsafe BELSAZO_FigType CMITC_FigDim_GetFigType(CMITC_FigDim* o)
    {
        return BELSAZO_FigType.Dim;
    }
}
