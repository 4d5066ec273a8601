/*
 * Bridges a managed drawing control and native figure structures held in raw memory, and carries
 * the module's startup and shutdown plumbing. The helpers read native arrays by fixed offsets,
 * with a data pointer at offset 4 and an element count at offset 8, and copy their elements into
 * managed lists. In the other direction, they allocate and construct a native figure for a managed
 * figure's type, then bind its header values. Window wrappers reach the managed control through a
 * control-site pointer stored in the native object and cast it to VDFUICtrl. The lower half keeps
 * initialization state in shared static fields, and DomainUnload and Cleanup decrement a shared
 * domain count so that default-domain teardown runs only when that count reaches zero.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.ConstrainedExecution;
using System.Runtime.InteropServices;
using System.Security;
using System.Threading;
using System.Windows.Forms;

partial class Module1
{
    /// <summary>
    /// Copies each 24-byte point of the native list into a new managed CVDFPoint list. The element
    /// base pointer is read at offset 4 and the count at offset 8. indexAt advances 24 bytes per
    /// element, so element 2 starts 48 bytes past the base. The 24-byte stride matches the three
    /// doubles CopyTo writes at offsets 0, 8 and 16. A count of zero or less returns an empty list.
    /// </summary>
    internal static unsafe List<vDrawUICtrl.CVDFPoint> BELSAZO_FigControlHelpers_GetOutGeoPoints(CMITC_FigPointList* lstPT)
    {
        int i;
        int count;
        int indexAt;
        List<vDrawUICtrl.CVDFPoint> result;
        result = new List<vDrawUICtrl.CVDFPoint>();
        i = 0;
        count = *(int*)((nint)lstPT + 8);
        if (0 < count)
        {
            indexAt = 0;
            do
            {
                // The index is checked against the current count. If it is out of range,
                // AfxThrowInvalidArgException is called and the break ends the copy.
                if (i < 0 || i >= count)
                {
                    AfxThrowInvalidArgException();
                    break;
                }
                else
                {
                    // The element address is the int read from offset 4, used as the base, plus
                    // the running byte offset indexAt.
                    vDrawUICtrl.CVDFPoint cVDFPoint = BELSAZO_FigControlHelpers_CopyToFigPoint((CMITC_FigPoint3D*)(*(int*)((nint)lstPT + 4) + indexAt));
                    result.Add(cVDFPoint);
                    i = i + 1;
                    indexAt = indexAt + 24;
                    // The count is reread after every element, so the loop condition follows the
                    // list's current size rather than the size at entry.
                    count = *(int*)((nint)lstPT + 8);
                }
            }
            while (i < count);
        }
        return result;
    }

    /// <summary>
    /// Builds a managed list of strings from a native CString array. The element pointer is at
    /// offset 4 and the count is at offset 8. Each element takes 4 bytes, so element 3 is read at
    /// base + 12. The count is reread after each element, and an empty array yields an empty list.
    /// </summary>
    internal static unsafe List<string> BELSAZO_FigControlHelpers_GetStringList(CStringArray* lstID)
    {
        int i;
        int count;
        List<string> result;
        result = new List<string>();
        i = 0;
        count = *(int*)((nint)lstID + 8);
        if (0 < count)
        {
            do
            {
                if (i < 0 || i >= count)
                {
                    AfxThrowInvalidArgException();
                    break;
                }
                else
                {
                    // new string over the returned character pointer copies the characters into a
                    // fresh managed string. The list therefore holds its own text, independent of
                    // the native CString.
                    string text = new string(CString_GetString((ATL.CString*)(i * 4 + *(int*)((nint)lstID + 4))));

                    result.Add(text);
                    i = i + 1;
                    count = *(int*)((nint)lstID + 8);
                }
            }
            while (i < count);
        }
        return result;
    }

    /// <summary>
    /// Copies the first six values of pData into the native buffer and returns 1. If pData is null
    /// or shorter than six, it writes nothing and returns 0. Extra entries are ignored, so a
    /// 9-element array copies only indices 0 to 5. arData must have room for six doubles.
    /// </summary>
    internal static unsafe int BELSAZO_FigControlHelpers_CopyToDouble(double[] pData, double* arData)
    {
        int result;
        int i;
        if (pData != null && pData.Length >= 6)
        {
            i = 0;
            do
            {
                (*(arData + i)) = pData[i];
                i = i + 1;
            }
            while (i < 6);
            result = 1;
        }
        else
        {
            result = 0;
        }
        return result;
    }

    /// <summary>
    /// Writes a managed point's X, Y and Z as three doubles at byte offsets 0, 8 and 16 of the
    /// native point. This is the 24-byte layout that GetOutGeoPoints steps through. Returns 1, or
    /// returns 0 without writing when pData is null.
    /// </summary>
    internal static unsafe int BELSAZO_FigControlHelpers_CopyTo(CMITC_FigPoint3D* data, vDrawUICtrl.CVDFPoint pData)
    {
        if (pData == null)
        {
            return 0;
        }

        *(double*)data = pData.Pos_X;
        *(double*)((nint)data + 8) = pData.Pos_Y;
        *(double*)((nint)data + 16) = pData.Pos_Z;
        return 1;
    }

    internal static unsafe CMITC_FigBase* BELSAZO_FigControlHelpers_GetFigBase(vDrawUICtrl.VDF_FigBase pData)
    {
        CMITC_FigBase* FigBase = null;
        // GetFigType is called again in each else-if, once for every branch tested until one
        // matches.
        if (pData.GetFigType() == vDrawUICtrl.VDF_FigType.Base)
        {
            CMITC_FigBase* ptr = (CMITC_FigBase*)@new(112u);
            CMITC_FigBase* ptr2 = null;
            // constructed becomes true once the try body finishes, even when @new returned null.
            // Only an exception from the constructor leaves it false, so the finally block frees
            // memory on that path alone.
            bool constructed = false;
            try
            {
                if (ptr != null)
                {
                    // The string map starts at byte 84 of the figure. Its ints at offsets 4, 16
                    // and 20 are zeroed before the constructor runs; CMITC_FigKeyMap_Clear resets
                    // the same three offsets in a key map.
                    CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)ptr + 84);
                    *(int*)((nint)strMap + 4) = 0;
                    *(int*)((nint)strMap + 16) = 0;
                    *(int*)((nint)strMap + 20) = 0;
                    ptr2 = CMITC_FigBase_Construct(ptr);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    // On a constructor exception, the raw allocation goes back through
                    // OperatorDelete and the exception continues to the caller.
                    ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&OperatorDelete), ptr);
                }
            }
            // FigBase takes the constructed pointer first, and then the header values from pData
            // are bound into that object.
            FigBase = ptr2;
            BindValue_Base_Head(ptr2, pData);
        }
        else if (pData.GetFigType() == vDrawUICtrl.VDF_FigType.Arc)
        {
            // Arc figures take 256 bytes and get the same string-map setup at offset 84 as the
            // base branch.
            CMITC_FigArc* ptr3 = (CMITC_FigArc*)@new(256u);
            CMITC_FigArc* ptr4 = null;
            bool constructed = false;
            try
            {
                if (ptr3 != null)
                {
                    CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)ptr3 + 84);
                    *(int*)((nint)strMap + 4) = 0;
                    *(int*)((nint)strMap + 16) = 0;
                    *(int*)((nint)strMap + 20) = 0;
                    ptr4 = CMITC_FigArc_Construct(ptr3);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&OperatorDelete), ptr3);
                }
            }
            // The derived pointer is cast to CMITC_FigBase* for both the result and the binder.
            // The string map sits at offset 84 in every figure type handled here.
            FigBase = (CMITC_FigBase*)ptr4;
            BindValue_Arc_Head((CMITC_FigBase*)ptr4, pData);
        }
        else if (pData.GetFigType() == vDrawUICtrl.VDF_FigType.Circle)
        {
            // Circle figures take 240 bytes.
            CMITC_FigCircle* ptr5 = (CMITC_FigCircle*)@new(240u);
            CMITC_FigCircle* ptr6 = null;
            bool constructed = false;
            try
            {
                if (ptr5 != null)
                {
                    CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)ptr5 + 84);
                    *(int*)((nint)strMap + 4) = 0;
                    *(int*)((nint)strMap + 16) = 0;
                    *(int*)((nint)strMap + 20) = 0;
                    ptr6 = CMITC_FigCircle_Construct(ptr5);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&OperatorDelete), ptr5);
                }
            }
            FigBase = (CMITC_FigBase*)ptr6;
            BindValue_Circle_Head((CMITC_FigBase*)ptr6, pData);
        }
        else if (pData.GetFigType() == vDrawUICtrl.VDF_FigType.Dim)
        {
            // Dim figures take 280 bytes, the largest size allocated in this method.
            CMITC_FigDim* ptr7 = (CMITC_FigDim*)@new(280u);
            CMITC_FigDim* ptr8 = null;
            bool constructed = false;
            try
            {
                if (ptr7 != null)
                {
                    CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)ptr7 + 84);
                    *(int*)((nint)strMap + 4) = 0;
                    *(int*)((nint)strMap + 16) = 0;
                    *(int*)((nint)strMap + 20) = 0;
                    ptr8 = CMITC_FigDim_Construct(ptr7);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&OperatorDelete), ptr7);
                }
            }
            FigBase = (CMITC_FigBase*)ptr8;
            BindValue_Dim_Head((CMITC_FigBase*)ptr8, pData);
        }
        else if (pData.GetFigType() == vDrawUICtrl.VDF_FigType.Ellipse)
        {
            // Ellipse figures take 272 bytes.
            CMITC_FigEllipse* ptr9 = (CMITC_FigEllipse*)@new(272u);
            CMITC_FigEllipse* ptr10 = null;
            bool constructed = false;
            try
            {
                if (ptr9 != null)
                {
                    CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)ptr9 + 84);
                    *(int*)((nint)strMap + 4) = 0;
                    *(int*)((nint)strMap + 16) = 0;
                    *(int*)((nint)strMap + 20) = 0;
                    ptr10 = CMITC_FigEllipse_Construct(ptr9);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&OperatorDelete), ptr9);
                }
            }
            FigBase = (CMITC_FigBase*)ptr10;
            BindValue_Ellipse_Head((CMITC_FigBase*)ptr10, pData);
        }
        else if (pData.GetFigType() == vDrawUICtrl.VDF_FigType.Insert)
        {
            // Insert figures take 200 bytes.
            CMITC_FigInsert* ptr11 = (CMITC_FigInsert*)@new(200u);
            CMITC_FigInsert* ptr12 = null;
            bool constructed = false;
            try
            {
                if (ptr11 != null)
                {
                    CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)ptr11 + 84);
                    *(int*)((nint)strMap + 4) = 0;
                    *(int*)((nint)strMap + 16) = 0;
                    *(int*)((nint)strMap + 20) = 0;
                    *(int*)((nint)ptr11 + 180) = 0;
                    ptr12 = CMITC_FigInsert_Construct(ptr11);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&OperatorDelete), ptr11);
                }
            }
            FigBase = (CMITC_FigBase*)ptr12;
            BindValue_Insert_Head((CMITC_FigBase*)ptr12, pData);
        }
        else if (pData.GetFigType() == vDrawUICtrl.VDF_FigType.Line)
        {
            // Line figures take 160 bytes.
            CMITC_FigLine* ptr13 = (CMITC_FigLine*)@new(160u);
            CMITC_FigLine* ptr14 = null;
            bool constructed = false;
            try
            {
                if (ptr13 != null)
                {
                    CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)ptr13 + 84);
                    *(int*)((nint)strMap + 4) = 0;
                    *(int*)((nint)strMap + 16) = 0;
                    *(int*)((nint)strMap + 20) = 0;
                    ptr14 = CMITC_FigLine_Construct(ptr13);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&OperatorDelete), ptr13);
                }
            }
            FigBase = (CMITC_FigBase*)ptr14;
            BindValue_Line_Head((CMITC_FigBase*)ptr14, pData);
        }
        else if (pData.GetFigType() == vDrawUICtrl.VDF_FigType.MText)
        {
            // MText figures take 192 bytes.
            CMITC_FigMText* ptr15 = (CMITC_FigMText*)@new(192u);
            CMITC_FigMText* ptr16 = null;
            bool constructed = false;
            try
            {
                if (ptr15 != null)
                {
                    CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)ptr15 + 84);
                    *(int*)((nint)strMap + 4) = 0;
                    *(int*)((nint)strMap + 16) = 0;
                    *(int*)((nint)strMap + 20) = 0;
                    ptr16 = CMITC_FigMText_Construct(ptr15);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&OperatorDelete), ptr15);
                }
            }
            FigBase = (CMITC_FigBase*)ptr16;
            BindValue_MText_Head((CMITC_FigBase*)ptr16, pData);
        }
        else if (pData.GetFigType() == vDrawUICtrl.VDF_FigType.Point)
        {
            // Point figures take 136 bytes.
            CMITC_FigPoint* ptr17 = (CMITC_FigPoint*)@new(136u);
            CMITC_FigPoint* ptr18 = null;
            bool constructed = false;
            try
            {
                if (ptr17 != null)
                {
                    CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)ptr17 + 84);
                    *(int*)((nint)strMap + 4) = 0;
                    *(int*)((nint)strMap + 16) = 0;
                    *(int*)((nint)strMap + 20) = 0;
                    ptr18 = CMITC_FigPoint_Construct(ptr17);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&OperatorDelete), ptr17);
                }
            }
            FigBase = (CMITC_FigBase*)ptr18;
            BindValue_Point_Head((CMITC_FigBase*)ptr18, pData);
        }
        else if (pData.GetFigType() == vDrawUICtrl.VDF_FigType.PolyLine)
        {
            // PolyLine figures take 264 bytes.
            CMITC_FigPolyLine* ptr19 = (CMITC_FigPolyLine*)@new(264u);
            CMITC_FigPolyLine* ptr20 = null;
            bool constructed = false;
            try
            {
                if (ptr19 != null)
                {
                    CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)ptr19 + 84);
                    *(int*)((nint)strMap + 4) = 0;
                    *(int*)((nint)strMap + 16) = 0;
                    *(int*)((nint)strMap + 20) = 0;
                    *(int*)((nint)ptr19 + 116) = 0;
                    *(int*)((nint)ptr19 + 136) = 0;
                    ptr20 = CMITC_FigPolyLine_Construct(ptr19);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&OperatorDelete), ptr19);
                }
            }
            FigBase = (CMITC_FigBase*)ptr20;
            BindValue_PolyLine_Head((CMITC_FigBase*)ptr20, pData);
        }
        else if (pData.GetFigType() == vDrawUICtrl.VDF_FigType.Rect)
        {
            // Rect figures take 256 bytes, the same size as Arc.
            CMITC_FigRect* ptr21 = (CMITC_FigRect*)@new(256u);
            CMITC_FigRect* ptr22 = null;
            bool constructed = false;
            try
            {
                if (ptr21 != null)
                {
                    CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)ptr21 + 84);
                    *(int*)((nint)strMap + 4) = 0;
                    *(int*)((nint)strMap + 16) = 0;
                    *(int*)((nint)strMap + 20) = 0;
                    ptr22 = CMITC_FigRect_Construct(ptr21);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&OperatorDelete), ptr21);
                }
            }
            FigBase = (CMITC_FigBase*)ptr22;
            BindValue_Rect_Head((CMITC_FigBase*)ptr22, pData);
        }
        else if (pData.GetFigType() == vDrawUICtrl.VDF_FigType.Text)
        {
            // Text figures take 176 bytes.
            CMITC_FigText* ptr23 = (CMITC_FigText*)@new(176u);
            CMITC_FigText* ptr24 = null;
            bool constructed = false;
            try
            {
                if (ptr23 != null)
                {
                    CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)ptr23 + 84);
                    *(int*)((nint)strMap + 4) = 0;
                    *(int*)((nint)strMap + 16) = 0;
                    *(int*)((nint)strMap + 20) = 0;
                    ptr24 = CMITC_FigText_Construct(ptr23);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&OperatorDelete), ptr23);
                }
            }
            FigBase = (CMITC_FigBase*)ptr24;
            BindValue_Text_Head((CMITC_FigBase*)ptr24, pData);
        }
        else if (pData.GetFigType() == vDrawUICtrl.VDF_FigType.AttriDef)
        {
            // AttriDef figures share the 176-byte size of Text, and their header is bound by
            // BindValue_AttDef_Head.
            CMITC_FigAttriDef* ptr25 = (CMITC_FigAttriDef*)@new(176u);
            CMITC_FigAttriDef* ptr26 = null;
            bool constructed = false;
            try
            {
                if (ptr25 != null)
                {
                    CMITC_FigCStrMap* strMap = (CMITC_FigCStrMap*)((nint)ptr25 + 84);
                    *(int*)((nint)strMap + 4) = 0;
                    *(int*)((nint)strMap + 16) = 0;
                    *(int*)((nint)strMap + 20) = 0;
                    ptr26 = CMITC_FigAttriDef_Construct(ptr25);
                }
                constructed = true;
            }
            finally
            {
                if (!constructed)
                {
                    ___CxxCallUnwindDelDtor((delegate*<void*, void>)(&OperatorDelete), ptr25);
                }
            }
            FigBase = (CMITC_FigBase*)ptr26;
            BindValue_AttDef_Head((CMITC_FigBase*)ptr26, pData);
        }
        // Null when the figure type matched none of the branches above.
        return FigBase;
    }

    /// <summary>
    /// Appends a copy of newElement to the hatch-line array and returns its index. The old count at
    /// offset 8 becomes the new index: growing from 3 to 4 places the copy at base + 3 * 88, since
    /// each hatch line takes 88 bytes. A negative count calls AfxThrowInvalidArgException.
    /// </summary>
    internal static unsafe int BELSAZO_FigControlHelpers_SetLinePatten(CMITC_FigHatchLineArray* o, CMITC_FigHatchLine* newElement)
    {
        int oldSize;
        int result;
        oldSize = *(int*)((nint)o + 8);
        if (oldSize < 0)
        {
            AfxThrowInvalidArgException();
        }
        CMITC_FigHatchLineArray_SetSize(o, oldSize + 1, -1);
        // The base pointer at offset 4 is read only after SetSize, so the copy lands in the
        // storage as it stands after growing.
        CMITC_FigControlHelpers_CopyLineTo((CMITC_FigHatchLine*)(oldSize * 88 + *(int*)((nint)o + 4)), newElement);
        result = oldSize;
        return result;
    }

    /// <summary>
    /// Stores newElement at nIndex. When nIndex is at or past the current count at offset 8, the
    /// array first grows to nIndex + 1, so setting index 5 in a 2-entry array grows it to 6. Each
    /// entry is 8 bytes holding two CStrings, at offsets 0 and 4, and each is assigned with
    /// CString_Assign. A negative index calls AfxThrowInvalidArgException.
    /// </summary>
    internal static unsafe void BELSAZO_FigControlHelpers_SetAt(CMITC_FigAttriArray* o, int nIndex, CMITC_FigAttri* newElement)
    {
        if (nIndex < 0)
        {
            AfxThrowInvalidArgException();
        }
        if (nIndex >= *(int*)((nint)o + 8))
        {
            CMITC_FigAttriArray_SetSize(o, nIndex + 1, -1);
        }
        CMITC_FigAttri* ptr = (CMITC_FigAttri*)(nIndex * 8 + *(int*)((nint)o + 4));
        CString_Assign((ATL.CString*)ptr, (ATL.CString*)newElement);
        CString_Assign((ATL.CString*)((nint)ptr + 4), (ATL.CString*)((nint)newElement + 4));
    }

    /// <summary>
    /// Zeroes only the int at offset 68 of the hatch line.
    /// </summary>
    internal static unsafe void CMITC_FigHatchLine_Clear(CMITC_FigHatchLine* o, uint A_0)
    {
        *(int*)((nint)o + 68) = 0;
    }

    /// <summary>
    /// Returns 0 and changes no state.
    /// </summary>
    internal static int _AfxInitManaged()
    {
        return 0;
    }

    /// <summary>
    /// Queues DestroyApp on the module's exit list through _atexit_m, so it runs when the module
    /// exits.
    /// </summary>
    internal static unsafe void RegisterAppDestructor()
    {
        _atexit_m((delegate*<void>)(&DestroyApp));
    }

    /// <summary>
    /// Puts the point at the origin (0, 0, 0) through CMITC_FigPoint3D_SetPos.
    /// </summary>
    internal static unsafe void CMITC_FigPoint3D_Init(CMITC_FigPoint3D* o)
    {
        CMITC_FigPoint3D_SetPos(o, 0d, 0d, 0d);
    }

    /// <summary>
    /// Zeroes the ints at offsets 4, 16 and 20. These are the same fields GetFigBase zeroes in each
    /// figure's string map before construction.
    /// </summary>
    internal static unsafe void CMITC_FigKeyMap_Clear(CMITC_FigKeyMap* o, uint A_0)
    {
        *(int*)((nint)o + 4) = 0;
        *(int*)((nint)o + 16) = 0;
        *(int*)((nint)o + 20) = 0;
    }

    /// <summary>
    /// Copies only the draw-window pointer at offset 4 and returns o for chaining. Both objects
    /// then refer to the same CMITC_VDrawWnd; no second draw window is created.
    /// </summary>
    internal static unsafe CMITC_2DFigDrawWnd* CMITC_2DFigDrawWnd_Assign(CMITC_2DFigDrawWnd* o, CMITC_2DFigDrawWnd* A_0)
    {
        *(int*)((nint)o + 4) = *(int*)((nint)A_0 + 4);
        return o;
    }

    /// <summary>
    /// Destroys the CString at offset 0; the fields after it are plain ints.
    /// </summary>
    internal static unsafe void BELSAZO_2DFigToolTipPro_Destroy(BELSAZO_2DFigToolTipPro* o)
    {
        CString_Destroy((ATL.CString*)o);
    }

    /// <summary>
    /// Assigns the CString at offset 0 through CString_Assign, copies the six ints at offsets 4 to
    /// 24 directly, and returns o.
    /// </summary>
    internal static unsafe BELSAZO_2DFigToolTipPro* BELSAZO_2DFigToolTipPro_Assign(BELSAZO_2DFigToolTipPro* o, BELSAZO_2DFigToolTipPro* A_0)
    {
        CString_Assign((ATL.CString*)o, (ATL.CString*)A_0);
        *(int*)((nint)o + 4) = *(int*)((nint)A_0 + 4);
        *(int*)((nint)o + 8) = *(int*)((nint)A_0 + 8);
        *(int*)((nint)o + 12) = *(int*)((nint)A_0 + 12);
        *(int*)((nint)o + 16) = *(int*)((nint)A_0 + 16);
        *(int*)((nint)o + 20) = *(int*)((nint)A_0 + 20);
        *(int*)((nint)o + 24) = *(int*)((nint)A_0 + 24);
        return o;
    }

    /// <summary>
    /// Assigns the pattern map at the start of the object with CMITC_FigHPattenMap_Assign, then
    /// copies the int at offset 28.
    /// </summary>
    internal static unsafe CMITC_FigHatchMgr* CMITC_FigHatchMgr_Assign(CMITC_FigHatchMgr* o, CMITC_FigHatchMgr* A_0)
    {
        CMITC_FigHPattenMap_Assign((CMITC_FigHPattenMap*)o, (CMITC_FigHPattenMap*)A_0);
        *(int*)((nint)o + 28) = *(int*)((nint)A_0 + 28);
        return o;
    }

    /// <summary>
    /// Zeroes the int at offset 8 only.
    /// </summary>
    internal static unsafe void CMITC_FigSet_Clear(CMITC_FigSet* o, uint A_0)
    {
        *(int*)((nint)o + 8) = 0;
    }

    /// <summary>
    /// Zeroes the int at offset 24 only.
    /// </summary>
    internal static unsafe void CMITC_FigGroup_Clear(CMITC_FigGroup* o, uint A_0)
    {
        *(int*)((nint)o + 24) = 0;
    }

    /// <summary>
    /// Zeroes the int at offset 16 only.
    /// </summary>
    internal static unsafe void CMITC_FigBlock_Clear(CMITC_FigBlock* o, uint A_0)
    {
        *(int*)((nint)o + 16) = 0;
    }

    /// <summary>
    /// Copies the six ints at offsets 4 to 24 and leaves offset 0 untouched. CMITC_FigUtil_Clear
    /// zeroes the same six fields.
    /// </summary>
    internal static unsafe CMITC_FigUtil* CMITC_FigUtil_Assign(CMITC_FigUtil* o, CMITC_FigUtil* A_0)
    {
        *(int*)((nint)o + 4) = *(int*)((nint)A_0 + 4);
        *(int*)((nint)o + 8) = *(int*)((nint)A_0 + 8);
        *(int*)((nint)o + 12) = *(int*)((nint)A_0 + 12);
        *(int*)((nint)o + 16) = *(int*)((nint)A_0 + 16);
        *(int*)((nint)o + 20) = *(int*)((nint)A_0 + 20);
        *(int*)((nint)o + 24) = *(int*)((nint)A_0 + 24);
        return o;
    }

    internal static unsafe void CMITC_FigUtil_Clear(CMITC_FigUtil* o, uint A_0)
    {
        *(int*)((nint)o + 4) = 0;
        *(int*)((nint)o + 8) = 0;
        *(int*)((nint)o + 12) = 0;
        *(int*)((nint)o + 16) = 0;
        *(int*)((nint)o + 20) = 0;
        *(int*)((nint)o + 24) = 0;
    }

    /// <summary>
    /// Zeroes twelve int fields between offsets 8 and 112. Offset 32 is among them, which
    /// EnableChange and DisableChange read as the native window handle, and so is offset 108, which
    /// get_Handle reads as the control site.
    /// </summary>
    internal static unsafe void CWinFormsControl_Clear(CWnd* o, uint A_0)
    {
        *(int*)((nint)o + 8) = 0;
        *(int*)((nint)o + 28) = 0;
        *(int*)((nint)o + 32) = 0;
        *(int*)((nint)o + 40) = 0;
        *(int*)((nint)o + 44) = 0;
        *(int*)((nint)o + 80) = 0;
        *(int*)((nint)o + 84) = 0;
        *(int*)((nint)o + 92) = 0;
        *(int*)((nint)o + 100) = 0;
        *(int*)((nint)o + 104) = 0;
        *(int*)((nint)o + 108) = 0;
        *(int*)((nint)o + 112) = 0;
    }

    /// <summary>
    /// Destroys the control through CWnd_Destroy, treating it as a plain CWnd.
    /// </summary>
    internal static unsafe void CWinFormsControl_Destroy(Microsoft.VisualC.MFC.CWinFormsControl* o)
    {
        CWnd_Destroy((CWnd*)o);
    }

    /// <summary>
    /// Creates the draw window held at offset 4 under pParent, passing the control ID through.
    /// </summary>
    internal static unsafe void CMITC_2DFigDrawWnd_StartDrawWnd(CMITC_2DFigDrawWnd* o, uint CtrlId, CWnd* pParent)
    {
        CMITC_VDrawWnd_CreateDrawWnd((CMITC_VDrawWnd*)(*(int*)((nint)o + 4)), CtrlId, pParent);
    }

    /// <summary>
    /// Finds the managed control in three steps: follow the draw window at offset 4 to its embedded
    /// wrapper, read the site pointer at offset 108 of that wrapper, and pass it to
    /// GetManagedControl. Offset 108 of the wrapper is offset 112 of the draw window, the same site
    /// CreateDrawWnd reads. The method then returns whatever AddLine_TestCode returns.
    /// </summary>
    internal static unsafe int CMITC_2DFigDrawWnd_AddLine(CMITC_2DFigDrawWnd* o)
    {
        Microsoft.VisualC.MFC.CWinFormsControlSite* controlSite = (Microsoft.VisualC.MFC.CWinFormsControlSite*)(*(int*)((nint)CMITC_VDrawWnd_get_UnManaged((CMITC_VDrawWnd*)(*(int*)((nint)o + 4))) + 108));
        Control control = null;
        if (controlSite != null)
        {
            control = GetManagedControl(controlSite);
        }

        return ((vDrawUICtrl.VDFUICtrl)control).AddLine_TestCode();
    }

    /// <summary>
    /// Returns the draw-window pointer stored at offset 4, the same one StartDrawWnd and AddLine
    /// follow.
    /// </summary>
    internal static unsafe CMITC_VDrawWnd* CMITC_2DFigDrawWnd_get_DrawWnd(CMITC_2DFigDrawWnd* o)
    {
        return (CMITC_VDrawWnd*)(*(int*)((nint)o + 4));
    }

    /// <summary>
    /// Records pParent at offset 120, then passes the parent's native window handle, read from
    /// offset 32 of the CWnd, to the managed control's SetHWnd. The control is found through the
    /// site pointer at offset 112.
    /// </summary>
    internal static unsafe void CMITC_VDrawWnd_CreateDrawWnd(CMITC_VDrawWnd* o, uint nBindID, CWnd* pParent)
    {
        *(int*)((nint)o + 120) = (int)pParent;
        IntPtr parentHandle = new IntPtr(*(int*)((nint)pParent + 32));
        Microsoft.VisualC.MFC.CWinFormsControlSite* controlSite = (Microsoft.VisualC.MFC.CWinFormsControlSite*)(*(int*)((nint)o + 112));
        Control control = null;
        if (controlSite != null)
        {
            control = GetManagedControl(controlSite);
        }

        ((vDrawUICtrl.VDFUICtrl)control).SetHWnd(parentHandle);
    }

    /// <summary>
    /// Returns 1 once the wrapper at offset 4 has a window handle at its offset 32 and the managed
    /// control's FigUtil() returns an object; otherwise returns 0. A zero handle returns 0 before
    /// the managed control is looked up.
    /// </summary>
    internal static unsafe int CMITC_VDrawWnd_get_Created(CMITC_VDrawWnd* o)
    {
        CMITC_VDrawWnd* ptr = (CMITC_VDrawWnd*)((nint)o + 4);
        int result;
        if (ptr == null || *(int*)((nint)ptr + 32) == 0)
        {
            return 0;
        }

        Microsoft.VisualC.MFC.CWinFormsControlSite* controlSite = (Microsoft.VisualC.MFC.CWinFormsControlSite*)(*(int*)((nint)o + 112));
        Control control = null;
        if (controlSite != null)
        {
            control = GetManagedControl(controlSite);
        }

        if (((vDrawUICtrl.VDFUICtrl)control).FigUtil() != null)
        {
            result = 1;
        }
        else
        {
            result = 0;
        }
        return result;
    }

    /// <summary>
    /// Creates the managed control inside the wrapper at offset 4, but only when the wrapper has no
    /// window handle and no control unknown yet. The parent is the CWnd pointer read from offset 4
    /// of the data-exchange object. Once a handle exists, later calls do nothing.
    /// </summary>
    internal static unsafe void CMITC_VDrawWnd_CreateStatusForWnd(CMITC_VDrawWnd* o, uint nBinID, CDataExchange* pDX)
    {
        CMITC_VDrawWnd* ptr = (CMITC_VDrawWnd*)((nint)o + 4);
        if (*(int*)((nint)ptr + 32) == 0)
        {
            if (CWnd_GetControlUnknown((CWnd*)ptr) == null)
            {
                if (CWinFormsControl_CreateManagedControl((Microsoft.VisualC.MFC.CWinFormsControl*)ptr, 0u, (int)nBinID, (CWnd*)(*(int*)((nint)pDX + 4))) == 0)
                {
                    // A zero return from CreateManagedControl means creation failed, and it is
                    // reported by throwing a not-supported exception.
                    AfxThrowNotSupportedException();
                }
            }
        }
    }

    /// <summary>
    /// The wrapper is embedded in the draw window at offset 4, so this returns an address inside o.
    /// By contrast, get_DrawWnd dereferences offset 4 of its object.
    /// </summary>
    internal static unsafe Microsoft.VisualC.MFC.CWinFormsControl* CMITC_VDrawWnd_get_UnManaged(CMITC_VDrawWnd* o)
    {
        return (Microsoft.VisualC.MFC.CWinFormsControl*)((nint)o + 4);
    }

    /// <summary>
    /// Reads the site at offset 108, gets the managed control, and returns its Handle as a native
    /// HWND. Reading Control.Handle creates the window handle if one does not exist yet.
    /// </summary>
    internal static unsafe HWND__* CWinFormsControl_get_Handle(Microsoft.VisualC.MFC.CWinFormsControl* o)
    {
        Microsoft.VisualC.MFC.CWinFormsControlSite* controlSite = (Microsoft.VisualC.MFC.CWinFormsControlSite*)(*(int*)((nint)o + 108));
        Control control = null;
        if (controlSite != null)
        {
            control = GetManagedControl(controlSite);
        }
        return (HWND__*)control.Handle.ToPointer();
    }

    /// <summary>
    /// Enables the native window whose handle is stored at offset 32.
    /// </summary>
    internal static unsafe void CWinFormsControl_EnableChange(CWnd* o)
    {
        EnableWindow((HWND__*)(*(int*)((nint)o + 32)), 1);
    }

    /// <summary>
    /// Same call as EnableChange with 0, which disables input to that window.
    /// </summary>
    internal static unsafe void CWinFormsControl_DisableChange(CWnd* o)
    {
        EnableWindow((HWND__*)(*(int*)((nint)o + 32)), 0);
    }

    /// <summary>
    /// Takes no action on the window or on pDX.
    /// </summary>
    internal static unsafe void CWinFormsControl_OnRenewValues(CWnd* o, CDataExchange* pDX)
    {
    }

    /// <summary>
    /// Rebuilds the GCHandle from the int at offset 4 and frees it, so its target is no longer kept
    /// alive. The stored value is then zeroed.
    /// </summary>
    internal static unsafe void CControlCreationInfoEx_Destroy(Microsoft.VisualC.MFC.CControlCreationInfoEx* o)
    {
        GCHandle gCHandle = (GCHandle)new IntPtr(*(int*)((nint)o + 4));
        gCHandle.Free();
        *(int*)((nint)o + 4) = 0;
    }

    /// <summary>
    /// Builds the application object through its CWinApp base constructor.
    /// </summary>
    internal static unsafe void CVDFWrapMgrApp_Construct(CVDFWrapMgrApp* o)
    {
        CWinApp_Construct((CWinApp*)o);
    }

    /// <summary>
    /// Runs the base CWinApp initialization and returns 1; the base call's result is not checked.
    /// </summary>
    internal static unsafe int CVDFWrapMgrApp_InitInstance(CVDFWrapMgrApp* o)
    {
        CWinApp_InitInstance((CWinApp*)o);
        return 1;
    }

    /// <summary>
    /// Returns the fixed value 5000 without reading o.
    /// </summary>
    internal static unsafe uint CWinApp_PreCloseFrame_0(CWinApp* o)
    {
        return 5000u;
    }

    /// <summary>
    /// Returns null; OpenProcessValue below likewise returns 0.
    /// </summary>
    internal static unsafe void* CWinApp_OpenProcessKey(CWinApp* o)
    {
        return null;
    }

    internal static unsafe uint CWinApp_OpenProcessValue(CWinApp* o)
    {
        return 0u;
    }

    /// <summary>
    /// Each NeedIdleTime* method masks the flag word at offset 172 with one bit and returns that
    /// bit's value, not 1. This one returns 0x20 (32) when the bit is set and 0 when it is clear,
    /// so callers must test for nonzero.
    /// </summary>
    internal static unsafe int CWinApp_NeedIdleTimeLocal(CWinApp* o)
    {
        return *(int*)((nint)o + 172) & 0x20;
    }

    internal static unsafe int CWinApp_NeedIdleTimeLocalOrWithCls(CWinApp* o)
    {
        // Tests bit 0x10 of the same flag word, returning 16 or 0.
        return *(int*)((nint)o + 172) & 0x10;
    }

    internal static unsafe int CWinApp_NeedIdleTimeState(CWinApp* o)
    {
        // Tests bit 8, returning 8 or 0.
        return *(int*)((nint)o + 172) & 8;
    }

    internal static unsafe int CWinApp_NeedIdleTimeThread(CWinApp* o)
    {
        // Tests bit 4, returning 4 or 0.
        return *(int*)((nint)o + 172) & 4;
    }

    internal static unsafe int CWinApp_NeedIdleTimeUpdateCmdUI(CWinApp* o)
    {
        // Tests bit 2, returning 2 or 0.
        return *(int*)((nint)o + 172) & 2;
    }

    internal static unsafe int CWinApp_NeedIdleTimeFreeTempForKeepingLoad(CWinApp* o)
    {
        // Tests bit 1, the only mask here whose set result is 1.
        return *(int*)((nint)o + 172) & 1;
    }

    /// <summary>
    /// Stores whether the module is a DLL at offset 0 and its instance handle at offset 4. For a
    /// DLL, it then calls InternalDllMain with reason 1, the attach code. PostDllMain_Close uses
    /// the same two fields to send reason 0, so both must stay intact between the calls.
    /// </summary>
    internal static unsafe PostDllMain* PostDllMain_Construct(PostDllMain* o)
    {
        *(int*)o = 0;
        *(int*)o = AfxIsModuleDll();
        HINSTANCE__* hInstance = AfxGetInstanceHandleHelper();
        *(int*)((nint)o + 4) = (int)hInstance;

        if (*(int*)o != 0)
        {
            InternalDllMain(hInstance, 1u, null);
        }
        return o;
    }

    /// <summary>
    /// Sends the detach reason 0 with the stored instance handle, but only when construction
    /// recorded a DLL.
    /// </summary>
    internal static unsafe void PostDllMain_Close(PostDllMain* o)
    {
        if (*(int*)o != 0)
        {
            InternalDllMain((HINSTANCE__*)(*(int*)((nint)o + 4)), 0u, null);
        }
    }

    /// <summary>
    /// Calls RawDllMain with reason 1 and no instance handle, then returns o unchanged.
    /// </summary>
    internal static unsafe PostRawDllMain* PostRawDllMain_Construct(PostRawDllMain* o)
    {
        RawDllMain(null, 1u, null);
        return o;
    }

    /// <summary>
    /// Sends reason 1 to RawDllMain now and registers DetachRawDllMain for module exit, so the
    /// matching reason 0 call follows later.
    /// </summary>
    internal static unsafe void AttachRawDllMain()
    {
        RawDllMain(null, 1u, null);
        _atexit_m((delegate*<void>)(&DetachRawDllMain));
    }

    internal static unsafe void DetachRawDllMain()
    {
        RawDllMain(null, 0u, null);
    }

    /// <summary>
    /// Returns false only while __native_dllmain_reason is 1 or 0, the attach and detach codes.
    /// uint.MaxValue and any other value return true.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool IsSafeForManagedCode()
    {
        if (__native_dllmain_reason == uint.MaxValue)
        {
            return true;
        }
        bool inAttachOrDetach = __native_dllmain_reason == 1u || __native_dllmain_reason == 0u;
        return !inAttachOrDetach;
    }

    /// <summary>
    /// Throws an exception carrying both the original load failure and the follow-on one; Cleanup
    /// uses it when teardown itself fails.
    /// </summary>
    internal static void ThrowNestedModuleLoadException(Exception innerException, Exception nestedException)
    {
        throw new CrtImplementationDetails.ModuleLoadExceptionHandlerException("A nested exception occurred after the primary exception that caused the C++ module to fail to load.\n", innerException, nestedException);
    }

    /// <summary>
    /// Throws ModuleLoadException with the given message; the overload below also attaches an inner
    /// exception.
    /// </summary>
    internal static void ThrowModuleLoadException(string errorMessage)
    {
        throw new CrtImplementationDetails.ModuleLoadException(errorMessage);
    }

    internal static void ThrowModuleLoadException(string errorMessage, Exception innerException)
    {
        throw new CrtImplementationDetails.ModuleLoadException(errorMessage, innerException);
    }

    /// <summary>
    /// Adds handler to the module uninitializer's handler list; InitializeUninitializer registers
    /// DomainUnload this way.
    /// </summary>
    internal static void RegisterModuleUninitializer(EventHandler handler)
    {
        CrtImplementationDetails.ModuleUninitializer._ModuleUninitializer.AddHandler(handler);
    }

    /// <summary>
    /// Builds a System.Guid from the native 16-byte GUID layout. It reads a 32-bit value at offset
    /// 0, two 16-bit values at offsets 4 and 6, and eight single bytes at offsets 8 to 15, in that
    /// order.
    /// </summary>
    [SecuritySafeCritical]
    internal static unsafe Guid FromGUID(_GUID* guid)
    {
        Guid result = new Guid((uint)(*(int*)guid), *(ushort*)((nint)guid + 4), *(ushort*)((nint)guid + 6), *(byte*)((nint)guid + 8), *(byte*)((nint)guid + 9), *(byte*)((nint)guid + 10), *(byte*)((nint)guid + 11), *(byte*)((nint)guid + 12), *(byte*)((nint)guid + 13), *(byte*)((nint)guid + 14), *(byte*)((nint)guid + 15));
        return result;
    }

    /// <summary>
    /// Returns 0. Nothing is read from cookie; the only other action is passing a boxed constant to
    /// GC.KeepAlive.
    /// </summary>
    [SecuritySafeCritical]
    internal static unsafe int DoNothing(void* cookie)
    {
        GC.KeepAlive((object)int.MaxValue);
        return 0;
    }

    /// <summary>
    /// True in two cases: per-process state exists but is not initialized, or native state exists,
    /// is not initialized, and the native startup state is still __uninitialized. A native startup
    /// already begun elsewhere keeps the second case false.
    /// </summary>
    [SecuritySafeCritical]
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool NeedsInitialization()
    {
        return (HasPerProcess() && !PerProcessInitialized) || (HasNative() && !NativeInitialized && __native_startup_state == __enative_startup_state.__uninitialized);
    }

    /// <summary>
    /// Reports the Entered flag as is, without changing it.
    /// </summary>
    [return: MarshalAs(UnmanagedType.U1)]
    internal static bool NeedsUninitialization()
    {
        return Entered;
    }

    /// <summary>
    /// Clears Initialized. DomainUnload checks this flag before doing any teardown.
    /// </summary>
    internal static void ResetInitialized()
    {
        Initialized = 0;
    }

    /// <summary>
    /// Clears Uninitialized, the flag DomainUnload swaps to 1 so its teardown runs once. After this
    /// reset, a later unload can run the teardown again.
    /// </summary>
    internal static void ResetUninitialized()
    {
        Uninitialized = 0;
    }

    internal static void ResetIsDefaultDomain()
    {
        IsDefaultDomain = false;
    }

    /// <summary>
    /// Each of these progress resets returns one phase marker to State.Uninitialized; this one
    /// covers vtables.
    /// </summary>
    internal static void ResetVtablesProgress()
    {
        VtablesProgress = CrtImplementationDetails.Progress.State.Uninitialized;
    }

    internal static void ResetNativeProgress()
    {
        NativeProgress = CrtImplementationDetails.Progress.State.Uninitialized;
    }

    internal static void ResetPerProcessProgress()
    {
        PerProcessProgress = CrtImplementationDetails.Progress.State.Uninitialized;
    }

    internal static void ResetPerAppDomainProgress()
    {
        PerAppDomainProgress = CrtImplementationDetails.Progress.State.Uninitialized;
    }

    /// <summary>
    /// Stores the message for this stage in the LanguageSupport root string first, then runs the
    /// default-domain setup. The next stage overwrites the string with its own message.
    /// </summary>
    [SecurityCritical]
    internal static unsafe void InitializeDefaultAppDomain(CrtImplementationDetails.LanguageSupport* o)
    {
        GcRootString_Assign((GcRootString*)o, "The C++ module failed to load while attempting to initialize the default appdomain.\n");
        InitializeDefaultAppDomainCore();
    }

    [DebuggerStepThrough]
    [SecurityCritical]
    internal static unsafe void InitializeUninitializer(CrtImplementationDetails.LanguageSupport* o)
    {
        // Sets this stage's message, then registers DomainUnload through
        // RegisterModuleUninitializer.
        GcRootString_Assign((GcRootString*)o, "The C++ module failed to load during registration for the unload events.\n");
        RegisterModuleUninitializer(new EventHandler(DomainUnload));
    }

    [SecurityCritical]
    internal static void UninitializeAppDomain()
    {
        // Runs the per-appdomain exit callback.
        _app_exit_callback();
    }

    /// <summary>
    /// Runs the process-level exit callback and clears PerProcessInitialized. It calls _cexit and
    /// resets __native_startup_state only when NativeInitializedByModule is set, so native state
    /// started elsewhere is left alone. NativeInitialized is cleared either way, and 0 is returned.
    /// </summary>
    [SecurityCritical]
    internal static unsafe int UninitializeDefaultDomainCallback(void* cookie)
    {
        _exit_callback();
        PerProcessInitialized = false;
        if (NativeInitializedByModule)
        {
            _cexit();
            __native_startup_state = __enative_startup_state.__uninitialized;
            NativeInitializedByModule = false;
        }
        NativeInitialized = false;
        return 0;
    }

    /// <summary>
    /// Runs teardown at most once per Uninitialized flag: Interlocked.Exchange sets it to 1, and
    /// only the caller that saw 0 goes on. Nothing happens before Initialized is set. With two
    /// domains counted, the first unload drops AppDomainCount to 1 and clears only that domain. The
    /// second drops it to 0 and also uninitializes the default domain.
    /// </summary>
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    [SecurityCritical]
    [PrePrepareMethod]
    internal static void DomainUnload(object source, EventArgs arguments)
    {
        if (Initialized != 0 && Interlocked.Exchange(ref Uninitialized, 1) == 0)
        {
            bool lastDomain = Interlocked.Decrement(ref AppDomainCount) == 0;
            UninitializeAppDomain();
            if (lastDomain)
            {
                UninitializeDefaultDomain();
            }
        }
    }

    /// <summary>
    /// Undoes a load that failed with innerException. It decrements AppDomainCount, uninitializes
    /// this domain and, if the count reached 0, the default domain too. A failure during this is
    /// rethrown together with innerException; the bare catch covers throws that are not Exception
    /// objects and passes a null nested exception.
    /// </summary>
    [SecurityCritical]
    [ReliabilityContract(Consistency.WillNotCorruptState, Cer.Success)]
    [DebuggerStepThrough]
    internal static unsafe void Cleanup(CrtImplementationDetails.LanguageSupport* o, Exception innerException)
    {
        try
        {
            bool lastDomain = Interlocked.Decrement(ref AppDomainCount) == 0;
            UninitializeAppDomain();
            if (lastDomain)
            {
                UninitializeDefaultDomain();
            }
        }
        catch (Exception nestedException)
        {
            ThrowNestedModuleLoadException(innerException, nestedException);
        }
        catch
        {
            ThrowNestedModuleLoadException(innerException, null);
        }
    }

    /// <summary>
    /// Constructs the root string at the start of LanguageSupport, which the Initialize* methods
    /// later fill with their stage messages.
    /// </summary>
    [SecurityCritical]
    internal static unsafe CrtImplementationDetails.LanguageSupport* LanguageSupport_Construct(CrtImplementationDetails.LanguageSupport* o)
    {
        GcRootString_Construct((GcRootString*)o);
        return o;
    }

    [SecurityCritical]
    internal static unsafe void LanguageSupport_Destroy(CrtImplementationDetails.LanguageSupport* o)
    {
        // Destroys the root string set up by LanguageSupport_Construct.
        GcRootString_Destroy((GcRootString*)o);
    }
}
