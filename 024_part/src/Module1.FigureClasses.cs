/*
 * Low-level helpers for several figure records held in raw memory: each kind has a factory that
 * allocates a fixed-size block, zeroes a few fields and passes it to an initializer, along with
 * field initialization, copy, 1-or-0 checks and a fixed type tag. Every field is reached by a byte
 * offset from the record pointer, so the allocation, reset and copy methods of one kind must agree
 * on offsets. Hatch-pattern calls on a manager record are forwarded to a WinForms control found
 * through a chain of lookups that starts from the int at offset 28. Color records keep a value
 * with -1 and -2 sentinels plus a second int. Attribute arrays of 8-byte elements are copied
 * element by element and streamed through an archive in bounded chunks.
 */
using System;
using System.Runtime.InteropServices;
using System.Security;
using System.Windows.Forms;

using System.Drawing;
using Microsoft.VisualC.MFC;
using vDrawUICtrl;

unsafe
internal partial class Module1
{
	/// <summary>
	/// Code passed to AfxThrowArchiveException in adv when bgg returns fewer bytes than requested.
	/// </summary>
	private const int ArchiveEndOfFile = 3;

	/// <summary>
	/// Zeroes the same three ints at offsets 84+4, 84+16 and 84+20 that every factory below zeroes
	/// before its initializer runs; the uint argument is not read.
	/// </summary>
	internal static unsafe void abp(CMITC_FigDim* o, uint A_0)
	{
		*(int*)((nint)o + 84 + 4) = 0;
		*(int*)((nint)o + 84 + 16) = 0;
		*(int*)((nint)o + 84 + 20) = 0;
	}

	internal static unsafe CObject* abq()
	{
		CMITC_FigEllipse* fig = (CMITC_FigEllipse*)@new(272u);
		// Set only after abu returns, so the finally block can tell a normal exit from an
		// exception thrown during construction.
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigEllipse* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				result = abu(fig);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				// Reached only if abu threw: the half-built block is handed to the unwind helper
				// with wz so it is released rather than leaked.
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CObject*)result;
	}

	/// <summary>
	/// abr, adj, aee, afh, aft, agu and ahw all return zk()'s result; aer alone returns ahx()'s.
	/// </summary>
	internal static unsafe CRuntimeClass* abr()
	{
		return zk();
	}

	/// <summary>
	/// Runs the shared zn step on the base part first, then zeroes the ellipse's own doubles and
	/// point and initializes the hatch at offset 176 through acg.
	/// </summary>
	internal static unsafe void abv(CMITC_FigEllipse* o)
	{
		zn((CMITC_FigBase*)o);
		*(double*)((nint)o + 136) = 0.0;
		*(double*)((nint)o + 144) = 0.0;
		tr((CMITC_FigPoint3D*)((nint)o + 112), 0.0, 0.0, 0.0);
		*(double*)((nint)o + 168) = 0.0;
		*(double*)((nint)o + 152) = 0.0;
		*(double*)((nint)o + 160) = 0.0;
		acg((CMITC_FigHatch*)((nint)o + 176));
	}

	/// <summary>
	/// Returns 1 only when both doubles at 136 and 144 have magnitude of at least 1E-06; for
	/// example 2.0 and 0.0000005 gives 0. NaN fails the &lt; test, so a NaN value counts as nonzero
	/// here.
	/// </summary>
	internal static unsafe int abx(CMITC_FigEllipse* o)
	{
		if (!(Math.Abs(*(double*)((nint)o + 136)) < 1E-06) && !(Math.Abs(*(double*)((nint)o + 144)) < 1E-06))
		{
			return 1;
		}
		return 0;
	}

	/// <summary>
	/// Same allocation and cleanup path as abq, but passes the source record o to abu together with
	/// the new block.
	/// </summary>
	internal static unsafe CMITC_FigBase* aby(CMITC_FigEllipse* o)
	{
		CMITC_FigEllipse* fig = (CMITC_FigEllipse*)@new(272u);
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigEllipse* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				result = abu(fig, o);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CMITC_FigBase*)result;
	}

	internal static unsafe BELSAZO_FigType acb(CMITC_FigEllipse* o)
	{
		return BELSAZO_FigType.Ellipse;
	}

	/// <summary>
	/// Zeroes the same three map ints that abq clears before construction.
	/// </summary>
	internal static unsafe void acc(CMITC_FigEllipse* o, uint A_0)
	{
		*(int*)((nint)o + 84 + 4) = 0;
		*(int*)((nint)o + 84 + 16) = 0;
		*(int*)((nint)o + 84 + 20) = 0;
	}

	/// <summary>
	/// Zeroes the two points at offsets 8 and 32 and the double at 56, and runs ua on the list at
	/// offset 64.
	/// </summary>
	internal static unsafe void acj(CMITC_FigHatchLine* o)
	{
		tr((CMITC_FigPoint3D*)((nint)o + 8), 0.0, 0.0, 0.0);
		*(double*)((nint)o + 56) = 0.0;
		ua((CMITC_FigDblList*)((nint)o + 64));
		tr((CMITC_FigPoint3D*)((nint)o + 32), 0.0, 0.0, 0.0);
	}

	internal static unsafe CMITC_FigHatchPatten* acn(CMITC_FigHatchPatten* o, CMITC_FigHatchPatten* src)
	{
		// The self-assignment check keeps uf and bft from being called with the same object as
		// target and source.
		if (o != src)
		{
			uf((CMITC_FigHLineList*)((nint)o + 8), (CMITC_FigHLineList*)((nint)src + 8));
			bft((ATL.m*)((nint)o + 4), (ATL.m*)((nint)src + 4));
		}
		return o;
	}

	/// <summary>
	/// Converts the pattern through axf, using the control's FigUtil().Creater(), then adds the
	/// result to the control's hatch manager.
	/// </summary>
	internal static unsafe void acq(CMITC_FigHatchMgr* o, CMITC_FigHatchPatten* Patten)
	{
		// Follows the int at offset 28 through atr, bcf and bck, then reads the int at offset 108
		// of that result as the control site pointer.
		CWinFormsControlSite* site = (CWinFormsControlSite*)(*(int*)((nint)bck(bcf(atr(*(int*)((nint)o + 28)))) + 108));
		VDFUICtrl vDFUICtrl = null;
		// adc is called only for a non-null site; otherwise the control reference stays null.
		if (site != null)
		{
			vDFUICtrl = (VDFUICtrl)adc(site);
		}
		VDF_FigHatchPatten value = axf(Patten, vDFUICtrl.FigUtil().Creater());
		// The site is looked up a second time from the same chain to get the control that receives
		// AddPatten.
		CWinFormsControlSite* controlSite = (CWinFormsControlSite*)(*(int*)((nint)bck(bcf(atr(*(int*)((nint)o + 28)))) + 108));
		Control control = null;
		if (controlSite != null)
		{
			control = adc(controlSite);
		}
		((VDFUICtrl)control).FigUtil().HatchMgr().AddPatten(value);
	}

	/// <summary>
	/// Removes the pattern named by strName; new string(char*) copies characters up to the first
	/// null character.
	/// </summary>
	internal static unsafe void acr(CMITC_FigHatchMgr* o, char* strName)
	{
		CWinFormsControlSite* site = (CWinFormsControlSite*)(*(int*)((nint)bck(bcf(atr(*(int*)((nint)o + 28)))) + 108));
		Control control = null;
		if (site != null)
		{
			control = adc(site);
		}
		((VDFUICtrl)control).FigUtil().HatchMgr().RemovePatten(new string(strName));
	}

	/// <summary>
	/// Returns 1 when the control's hatch manager reports a pattern with this name, else 0.
	/// </summary>
	internal static unsafe int acs(CMITC_FigHatchMgr* o, char* strName)
	{
		CWinFormsControlSite* site = (CWinFormsControlSite*)(*(int*)((nint)bck(bcf(atr(*(int*)((nint)o + 28)))) + 108));
		Control control = null;
		if (site != null)
		{
			control = adc(site);
		}
		return ((VDFUICtrl)control).FigUtil().HatchMgr().ExistPatten(new string(strName)) ? 1 : 0;
	}

	/// <summary>
	/// Asks the control's hatch manager to remove all of its patterns.
	/// </summary>
	internal static unsafe void act(CMITC_FigHatchMgr* o)
	{
		CWinFormsControlSite* site = (CWinFormsControlSite*)(*(int*)((nint)bck(bcf(atr(*(int*)((nint)o + 28)))) + 108));
		Control control = null;
		if (site != null)
		{
			control = adc(site);
		}
		((VDFUICtrl)control).FigUtil().HatchMgr().RemoveAll();
	}

	/// <summary>
	/// Looks up a pattern by name; on success copies it into Patten through aya and returns 1,
	/// otherwise leaves Patten untouched and returns 0.
	/// </summary>
	internal static unsafe int acu(CMITC_FigHatchMgr* o, char* strName, CMITC_FigHatchPatten* Patten)
	{
		VDF_FigHatchPatten found = null;
		CWinFormsControlSite* site = (CWinFormsControlSite*)(*(int*)((nint)bck(bcf(atr(*(int*)((nint)o + 28)))) + 108));
		Control control = null;
		if (site != null)
		{
			control = adc(site);
		}
		if (((VDFUICtrl)control).FigUtil().HatchMgr().GetPatten(new string(strName), ref found))
		{
			aya(Patten, found);
			return 1;
		}
		return 0;
	}

	/// <summary>
	/// Reads the first 32-bit int at o, widens it to a pointer-sized value, converts it to a
	/// GCHandle and casts the handle's target to CWinFormsEventsHelper.
	/// </summary>
	[SecuritySafeCritical]
	internal static unsafe CWinFormsEventsHelper ada(bh* o)
	{
		nint ptr = new IntPtr(*(int*)o);
		GCHandle gCHandle = (GCHandle)ptr;
		return (CWinFormsEventsHelper)gCHandle.Target;
	}

	[SecuritySafeCritical]
	internal static unsafe CWinFormsEventsHelper adb(bh* o)
	{
		nint ptr = new IntPtr(*(int*)o);
		GCHandle gCHandle = (GCHandle)ptr;
		return (CWinFormsEventsHelper)gCHandle.Target;
	}

	/// <summary>
	/// The helper handle sits 240 bytes into the site; the control comes from that helper's
	/// m_pControl field.
	/// </summary>
	internal static unsafe System.Windows.Forms.Control adc(CWinFormsControlSite* o)
	{
		CWinFormsControlSite* ptr = (CWinFormsControlSite*)((sbyte*)o + 240);
		System.Windows.Forms.Control m_pControl = ada((bh*)ptr).m_pControl;
		// Throws through AfxThrowInvalidArgException when either the helper or its control is
		// null, so callers never receive a null control from this method.
		if (adb((bh*)ptr) == null || m_pControl == null)
		{
			AfxThrowInvalidArgException();
		}
		return m_pControl;
	}

	internal static unsafe void adf(CMITC_FigHLineList* o)
	{
		wt((k*)o);
	}

	internal static unsafe void adg(CMITC_FigDblList* o)
	{
		wy((j*)o);
	}

	/// <summary>
	/// Creates a 200-byte block; besides the map fields it also zeroes the int at offset 180 before
	/// adm runs, and aec resets the same four ints.
	/// </summary>
	internal static unsafe CObject* adi()
	{
		CMITC_FigInsert* fig = (CMITC_FigInsert*)@new(200u);
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigInsert* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				*(int*)((nint)fig + 180) = 0;
				result = adm(fig);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CObject*)result;
	}

	internal static unsafe CRuntimeClass* adj()
	{
		return zk();
	}

	/// <summary>
	/// Returns 1 when bgn on the member at offset 112 reports a value above zero, else 0.
	/// </summary>
	internal static unsafe int adp(CMITC_FigInsert* o)
	{
		if (bgn((ATL.ai*)((nint)o + 112)) <= 0)
		{
			return 0;
		}
		return 1;
	}

	/// <summary>
	/// Same path as adi, but passes the source record o to adm with the new block.
	/// </summary>
	internal static unsafe CMITC_FigBase* adq(CMITC_FigInsert* o)
	{
		CMITC_FigInsert* fig = (CMITC_FigInsert*)@new(200u);
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigInsert* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				*(int*)((nint)fig + 180) = 0;
				result = adm(fig, o);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CMITC_FigBase*)result;
	}

	/// <summary>
	/// Copies nCount 8-byte elements from pSrc to pDest, calling bft on the two 4-byte members at
	/// offsets 0 and 4 of each element.
	/// </summary>
	internal static unsafe void adr(CMITC_FigAttri* pDest, CMITC_FigAttri* pSrc, int nCount)
	{
		// With nCount of zero nothing happens, and the null checks are skipped as well.
		if (nCount != 0)
		{
			if (pDest == null || pSrc == null)
			{
				AfxThrowInvalidArgException();
			}
			// Only pSrc advances; dest is reached by adding this fixed distance. For example,
			// pDest = pSrc + 80 gives offset 80, so the element at pSrc + 8 is written to pSrc +
			// 88.
			int offset = (int)((nint)pDest - (nint)pSrc);
			do
			{
				nCount--;
				bft((ATL.m*)(offset + (nint)pSrc), (ATL.m*)pSrc);
				bft((ATL.m*)((nint)pSrc + offset + 4), (ATL.m*)((nint)pSrc + 4));
				pSrc = (CMITC_FigAttri*)((nint)pSrc + 8);
			}
			while (nCount != 0);
		}
	}

	/// <summary>
	/// Copies both 4-byte members of A_0 into o through bft and returns o; there is no
	/// self-assignment check.
	/// </summary>
	internal static unsafe CMITC_FigAttri* ads(CMITC_FigAttri* o, CMITC_FigAttri* A_0)
	{
		bft((ATL.m*)o, (ATL.m*)A_0);
		bft((ATL.m*)((nint)o + 4), (ATL.m*)((nint)A_0 + 4));
		return o;
	}

	/// <summary>
	/// Streams nCount 8-byte elements through the archive, choosing the bgf or bgg branch from bit
	/// 0 of the int at offset 24 of ar.
	/// </summary>
	internal static unsafe void adv(CArchive* ar, CMITC_FigAttri* pElements, int nCount)
	{
		// A null element pointer is allowed only when there is nothing to transfer.
		if (nCount != 0 && pElements == null)
		{
			AfxThrowInvalidArgException();
		}
		CMITC_FigAttri* readPtr;
		uint byteCount;
		if ((*(int*)((nint)ar + 24) & 1) == 0)
		{
			uint remaining = (uint)nCount;
			CMITC_FigAttri* writePtr = pElements;
			if ((uint)nCount > 0)
			{
				do
				{
					uint chunk;
					// Each call moves at most 268435455 elements; 268435455 * 8 = 2147483640
					// bytes, which still fits in the signed int used to advance the pointer.
					if (remaining >= 268435455u)
					{
						chunk = 268435455u;
					}
					else
					{
						chunk = remaining;
					}
					bgf(ar, (void*)writePtr, chunk * 8u);
					remaining -= chunk;
					// Advances by the bytes just passed, so the next chunk starts right after the
					// previous one.
					writePtr = (CMITC_FigAttri*)((int)(chunk * 8u) + (nint)writePtr);
				}
				while (remaining != 0);
			}
		}
		else
		{
			uint remaining = (uint)nCount;
			readPtr = pElements;
			if ((uint)nCount > 0)
			{
				do
				{
					uint chunk;
					if (remaining >= 268435455u)
					{
						chunk = 268435455u;
					}
					else
					{
						chunk = remaining;
					}
					byteCount = chunk * 8u;
					// A short count from bgg throws an archive exception with ArchiveEndOfFile
					// instead of moving on to the next chunk.
					if (bgg(ar, (void*)readPtr, byteCount) != byteCount)
					{
						AfxThrowArchiveException(ArchiveEndOfFile, null);
						break;
					}
					remaining -= chunk;
					readPtr = (CMITC_FigAttri*)((int)byteCount + (nint)readPtr);
				}
				while (remaining != 0);
			}
		}
	}

	/// <summary>
	/// The int at offset 8 is the element count and the int at offset 4 the element pointer.
	/// </summary>
	internal static unsafe void adw(bj* o, CArchive* A_0)
	{
		// When bit 0 is clear the current count is passed to bgc before the elements; otherwise
		// the count comes from bgd and adu is given that count and -1 before the elements are
		// processed.
		if ((*(int*)((nint)A_0 + 24) & 1) == 0)
		{
			bgc(A_0, (uint)(*(int*)((nint)o + 8)));
		}
		else
		{
			uint num = bgd(A_0);
			adu(o, (int)num, -1);
		}
		// Count and pointer are read only after adu, so the set-bit branch uses whatever values
		// adu left in the record.
		adv(A_0, (CMITC_FigAttri*)(*(int*)((nint)o + 4)), *(int*)((nint)o + 8));
	}

	internal static unsafe BELSAZO_FigType aeb(CMITC_FigInsert* o)
	{
		return BELSAZO_FigType.Insert;
	}

	/// <summary>
	/// Resets the same four ints that adi and adq zero before construction, including the one at
	/// offset 180.
	/// </summary>
	internal static unsafe void aec(CMITC_FigInsert* o, uint A_0)
	{
		*(int*)((nint)o + 84 + 4) = 0;
		*(int*)((nint)o + 84 + 16) = 0;
		*(int*)((nint)o + 84 + 20) = 0;
		*(int*)((nint)o + 180) = 0;
	}

	/// <summary>
	/// Creates a 160-byte block, clears the three map ints and lets aeh finish it; cleanup on
	/// failure matches abq.
	/// </summary>
	internal static unsafe CObject* aed()
	{
		CMITC_FigLine* fig = (CMITC_FigLine*)@new(160u);
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigLine* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				result = aeh(fig);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CObject*)result;
	}

	internal static unsafe CRuntimeClass* aee()
	{
		return zk();
	}

	/// <summary>
	/// After the shared zn step, sets both points at offsets 112 and 136 to the origin.
	/// </summary>
	internal static unsafe void aei(CMITC_FigLine* o)
	{
		zn((CMITC_FigBase*)o);
		tr((CMITC_FigPoint3D*)((nint)o + 112), 0.0, 0.0, 0.0);
		tr((CMITC_FigPoint3D*)((nint)o + 136), 0.0, 0.0, 0.0);
	}

	/// <summary>
	/// Returns 1 when ts, comparing the points at 112 and 136 with tolerance 1E-06, returns 0; any
	/// nonzero ts result gives 0.
	/// </summary>
	internal static unsafe int aek(CMITC_FigLine* o)
	{
		if (ts((CMITC_FigPoint3D*)((nint)o + 112), (CMITC_FigPoint3D*)((nint)o + 136), 1E-06) != 0)
		{
			return 0;
		}
		return 1;
	}

	/// <summary>
	/// Same path as aed, but passes the source record o to aeh with the new block.
	/// </summary>
	internal static unsafe CMITC_FigBase* ael(CMITC_FigLine* o)
	{
		CMITC_FigLine* fig = (CMITC_FigLine*)@new(160u);
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigLine* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				result = aeh(fig, o);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CMITC_FigBase*)result;
	}

	internal static unsafe BELSAZO_FigType aeo(CMITC_FigLine* o)
	{
		return BELSAZO_FigType.Line;
	}

	internal static unsafe void aep(CMITC_FigLine* o, uint A_0)
	{
		*(int*)((nint)o + 84 + 4) = 0;
		*(int*)((nint)o + 84 + 16) = 0;
		*(int*)((nint)o + 84 + 20) = 0;
	}

	internal static unsafe CRuntimeClass* aer()
	{
		return ahx();
	}

	/// <summary>
	/// Runs aia on the text part, then sets the double at 176 to 0.0 and the one at 184 to 0.8.
	/// </summary>
	internal static unsafe void aev(CMITC_FigMText* o)
	{
		aia((CMITC_FigText*)o);
		*(double*)((nint)o + 176) = 0.0;
		*(double*)((nint)o + 184) = 0.8;
	}

	/// <summary>
	/// Copies the text part through aib, then the two extra doubles at 176 and 184; returns o
	/// unchanged when o and data are the same record.
	/// </summary>
	internal static unsafe CMITC_FigMText* aew(CMITC_FigMText* o, CMITC_FigMText* data)
	{
		if (o != data)
		{
			aib((CMITC_FigText*)o, (CMITC_FigText*)data);
			*(double*)((nint)o + 184) = *(double*)((nint)data + 184);
			*(double*)((nint)o + 176) = *(double*)((nint)data + 176);
		}
		return o;
	}

	internal static unsafe BELSAZO_FigType afa(CMITC_FigMText* o)
	{
		return BELSAZO_FigType.MText;
	}

	internal static unsafe BELSAZO_FigType afc(CMITC_FigText* o)
	{
		return BELSAZO_FigType.Text;
	}

	internal static unsafe void afe(CMITC_FigText* o, uint A_0)
	{
		*(int*)((nint)o + 84 + 4) = 0;
		*(int*)((nint)o + 84 + 16) = 0;
		*(int*)((nint)o + 84 + 20) = 0;
	}

	internal static unsafe void aff(CMITC_FigMText* o, uint A_0)
	{
		*(int*)((nint)o + 84 + 4) = 0;
		*(int*)((nint)o + 84 + 16) = 0;
		*(int*)((nint)o + 84 + 20) = 0;
	}

	/// <summary>
	/// Creates a 136-byte block, clears the three map ints and lets afk finish it.
	/// </summary>
	internal static unsafe CObject* afg()
	{
		CMITC_FigPoint* fig = (CMITC_FigPoint*)@new(136u);
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigPoint* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				result = afk(fig);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CObject*)result;
	}

	internal static unsafe CRuntimeClass* afh()
	{
		return zk();
	}

	/// <summary>
	/// After the shared zn step, sets the point at offset 112 to the origin.
	/// </summary>
	internal static unsafe void afl(CMITC_FigPoint* o)
	{
		zn((CMITC_FigBase*)o);
		tr((CMITC_FigPoint3D*)((nint)o + 112), 0.0, 0.0, 0.0);
	}

	/// <summary>
	/// Same path as afg, but passes the source record o to afk with the new block.
	/// </summary>
	internal static unsafe CMITC_FigBase* afn(CMITC_FigPoint* o)
	{
		CMITC_FigPoint* fig = (CMITC_FigPoint*)@new(136u);
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigPoint* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				result = afk(fig, o);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CMITC_FigBase*)result;
	}

	internal static unsafe BELSAZO_FigType afq(CMITC_FigPoint* o)
	{
		return BELSAZO_FigType.Point;
	}

	internal static unsafe void afr(CMITC_FigPoint* o, uint A_0)
	{
		*(int*)((nint)o + 84 + 4) = 0;
		*(int*)((nint)o + 84 + 16) = 0;
		*(int*)((nint)o + 84 + 20) = 0;
	}

	/// <summary>
	/// Creates a 264-byte block; besides the map fields it zeroes the ints at 116 and 136, which
	/// agh also resets.
	/// </summary>
	internal static unsafe CObject* afs()
	{
		CMITC_FigPolyLine* fig = (CMITC_FigPolyLine*)@new(264u);
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigPolyLine* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				*(int*)((nint)fig + 116) = 0;
				*(int*)((nint)fig + 136) = 0;
				result = afw(fig);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CObject*)result;
	}

	internal static unsafe CRuntimeClass* aft()
	{
		return zk();
	}

	/// <summary>
	/// Initializes the point list at 112 with tw and the list at 132 with ua, zeroes the ints at
	/// 152 and 256, and initializes the hatch at 160 through acg.
	/// </summary>
	internal static unsafe void afx(CMITC_FigPolyLine* o)
	{
		zn((CMITC_FigBase*)o);
		tw((CMITC_FigPointList*)((nint)o + 112));
		ua((CMITC_FigDblList*)((nint)o + 132));
		*(int*)((nint)o + 152) = 0;
		acg((CMITC_FigHatch*)((nint)o + 160));
		*(int*)((nint)o + 256) = 0;
	}

	/// <summary>
	/// Copies the base part first through zp, then the list at 132, the point list at 112, the int
	/// at 152 and the hatch at 160.
	/// </summary>
	internal static unsafe CMITC_FigPolyLine* afy(CMITC_FigPolyLine* o, CMITC_FigPolyLine* data)
	{
		if (o != data)
		{
			zp((CMITC_FigBase*)o, (CMITC_FigBase*)data);
			ub((CMITC_FigDblList*)((nint)o + 132), (CMITC_FigDblList*)((nint)data + 132));
			tx((CMITC_FigPointList*)((nint)o + 112), (CMITC_FigPointList*)((nint)data + 112));
			*(int*)((nint)o + 152) = *(int*)((nint)data + 152);
			acf((CMITC_FigHatch*)((nint)o + 160), (CMITC_FigHatch*)((nint)data + 160));
		}
		return o;
	}

	/// <summary>
	/// Returns 0 when the int at offset 120 is below 2 and 1 otherwise; for example 1 gives 0 and 2
	/// gives 1.
	/// </summary>
	internal static unsafe int afz(CMITC_FigPolyLine* o)
	{
		int result;
		if (*(int*)((nint)o + 120) < 2)
		{
			result = 0;
		}
		else
		{
			result = 1;
		}
		return result;
	}

	/// <summary>
	/// Same path as afs, but passes the source record o to afw with the new block.
	/// </summary>
	internal static unsafe CMITC_FigBase* aga(CMITC_FigPolyLine* o)
	{
		CMITC_FigPolyLine* fig = (CMITC_FigPolyLine*)@new(264u);
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigPolyLine* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				*(int*)((nint)fig + 116) = 0;
				*(int*)((nint)fig + 136) = 0;
				result = afw(fig, o);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CMITC_FigBase*)result;
	}

	internal static unsafe void agb(CMITC_FigPointList* o)
	{
		xi((i*)o);
	}

	internal static unsafe BELSAZO_FigType age(CMITC_FigPolyLine* o)
	{
		return BELSAZO_FigType.PolyLine;
	}

	internal static unsafe void agf(CMITC_FigPointList* o, uint A_0)
	{
		*(int*)((nint)o + 4) = 0;
	}

	internal static unsafe void agg(CMITC_FigDblList* o, uint A_0)
	{
		*(int*)((nint)o + 4) = 0;
	}

	internal static unsafe void agh(CMITC_FigPolyLine* o, uint A_0)
	{
		*(int*)((nint)o + 84 + 4) = 0;
		*(int*)((nint)o + 84 + 16) = 0;
		*(int*)((nint)o + 84 + 20) = 0;
		*(int*)((nint)o + 116) = 0;
		*(int*)((nint)o + 136) = 0;
	}

	/// <summary>
	/// Default color: the value int becomes the -1 sentinel tested by agp, and the int at offset 4
	/// becomes 255.
	/// </summary>
	internal static unsafe BELSAZO_FigColor* agk(BELSAZO_FigColor* o)
	{
		*(int*)o = -1;
		*(int*)((nint)o + 4) = 255;
		return o;
	}

	/// <summary>
	/// Copies the caller's value and sets the int at offset 4 to 255, as the default overload does.
	/// </summary>
	internal static unsafe BELSAZO_FigColor* agk(BELSAZO_FigColor* o, uint* color)
	{
		*(int*)((nint)o + 4) = 255;
		*(int*)o = *(int*)color;
		return o;
	}

	internal static unsafe void agl(BELSAZO_FigColor* o, uint* color)
	{
		*(int*)o = *(int*)color;
	}

	/// <summary>
	/// Returns the raw value; the -1 sentinel comes back as 4294967295 and -2 as 4294967294.
	/// </summary>
	internal static unsafe uint agm(BELSAZO_FigColor* o)
	{
		return (uint)(*(int*)o);
	}

	/// <summary>
	/// Writes the -1 sentinel that agp checks for.
	/// </summary>
	internal static unsafe void agn(BELSAZO_FigColor* o)
	{
		*(int*)o = -1;
	}

	/// <summary>
	/// Writes the -2 sentinel that agq checks for.
	/// </summary>
	internal static unsafe void ago(BELSAZO_FigColor* o)
	{
		*(int*)o = -2;
	}

	internal static unsafe int agp(BELSAZO_FigColor* o)
	{
		if (*(int*)o == -1)
		{
			return 1;
		}
		return 0;
	}

	internal static unsafe int agq(BELSAZO_FigColor* o)
	{
		if (*(int*)o == -2)
		{
			return 1;
		}
		return 0;
	}

	/// <summary>
	/// Reads back the int at offset 4 that agk sets to 255 and ags overwrites with nTrans.
	/// </summary>
	internal static unsafe uint agr(BELSAZO_FigColor* o)
	{
		return (uint)(*(int*)((nint)o + 4));
	}

	internal static unsafe void ags(BELSAZO_FigColor* o, uint nTrans)
	{
		*(int*)((nint)o + 4) = (int)nTrans;
	}

	/// <summary>
	/// Creates a 256-byte block, clears the three map ints and lets agx finish it.
	/// </summary>
	internal static unsafe CObject* agt()
	{
		CMITC_FigRect* fig = (CMITC_FigRect*)@new(256u);
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigRect* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				result = agx(fig);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CObject*)result;
	}

	internal static unsafe CRuntimeClass* agu()
	{
		return zk();
	}

	/// <summary>
	/// After the shared zn step, zeroes the doubles at 136, 144 and 152 and the point at 112, and
	/// initializes the hatch at 160 through acg.
	/// </summary>
	internal static unsafe void agy(CMITC_FigRect* o)
	{
		zn((CMITC_FigBase*)o);
		*(double*)((nint)o + 136) = 0.0;
		*(double*)((nint)o + 144) = 0.0;
		tr((CMITC_FigPoint3D*)((nint)o + 112), 0.0, 0.0, 0.0);
		*(double*)((nint)o + 152) = 0.0;
		acg((CMITC_FigHatch*)((nint)o + 160));
	}

	/// <summary>
	/// Same test as abx: returns 1 only when both doubles at 136 and 144 have magnitude of at least
	/// 1E-06.
	/// </summary>
	internal static unsafe int aha(CMITC_FigRect* o)
	{
		if (!(Math.Abs(*(double*)((nint)o + 136)) < 1E-06) && !(Math.Abs(*(double*)((nint)o + 144)) < 1E-06))
		{
			return 1;
		}
		return 0;
	}

	/// <summary>
	/// Same path as agt, but passes the source record o to agx with the new block.
	/// </summary>
	internal static unsafe CMITC_FigBase* ahb(CMITC_FigRect* o)
	{
		CMITC_FigRect* fig = (CMITC_FigRect*)@new(256u);
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigRect* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				result = agx(fig, o);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CMITC_FigBase*)result;
	}

	internal static unsafe BELSAZO_FigType ahe(CMITC_FigRect* o)
	{
		return BELSAZO_FigType.Rect;
	}

	internal static unsafe void ahf(CMITC_FigRect* o, uint A_0)
	{
		*(int*)((nint)o + 84 + 4) = 0;
		*(int*)((nint)o + 84 + 16) = 0;
		*(int*)((nint)o + 84 + 20) = 0;
	}

	/// <summary>
	/// Copies the three members at 8, 12 and 16 through bft, then copies the doubles and ints field
	/// by field; nothing happens when o and src are the same record.
	/// </summary>
	internal static unsafe CMITC_FigTextStyle* ahj(CMITC_FigTextStyle* o, CMITC_FigTextStyle* src)
	{
		if (o != src)
		{
			bft((ATL.m*)((nint)o + 8), (ATL.m*)((nint)src + 8));
			bft((ATL.m*)((nint)o + 12), (ATL.m*)((nint)src + 12));
			bft((ATL.m*)((nint)o + 16), (ATL.m*)((nint)src + 16));
			*(double*)((nint)o + 24) = *(double*)((nint)src + 24);
			*(int*)((nint)o + 32) = *(int*)((nint)src + 32);
			*(int*)((nint)o + 36) = *(int*)((nint)src + 36);
			*(int*)((nint)o + 40) = *(int*)((nint)src + 40);
			*(int*)((nint)o + 44) = *(int*)((nint)src + 44);
			*(int*)((nint)o + 48) = *(int*)((nint)src + 48);
			*(double*)((nint)o + 56) = *(double*)((nint)src + 56);
		}
		return o;
	}

	/// <summary>
	/// Copies the member at offset 4 through bft, then the five ints at 8 through 24.
	/// </summary>
	internal static unsafe CMITC_FigLayerStyle* ahn(CMITC_FigLayerStyle* o, CMITC_FigLayerStyle* src)
	{
		if (o != src)
		{
			bft((ATL.m*)((nint)o + 4), (ATL.m*)((nint)src + 4));
			*(int*)((nint)o + 8) = *(int*)((nint)src + 8);
			*(int*)((nint)o + 12) = *(int*)((nint)src + 12);
			*(int*)((nint)o + 16) = *(int*)((nint)src + 16);
			*(int*)((nint)o + 20) = *(int*)((nint)src + 20);
			*(int*)((nint)o + 24) = *(int*)((nint)src + 24);
		}
		return o;
	}

	/// <summary>
	/// Creates a 176-byte block, clears the three map ints and lets ahz finish it.
	/// </summary>
	internal static unsafe CObject* ahv()
	{
		CMITC_FigText* fig = (CMITC_FigText*)@new(176u);
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigText* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				result = ahz(fig);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CObject*)result;
	}

	internal static unsafe CRuntimeClass* ahw()
	{
		return zk();
	}

	/// <summary>
	/// Returns 1 when bgn on the member at offset 136 reports a value above zero, else 0; ail
	/// applies the same test.
	/// </summary>
	internal static unsafe int aic(CMITC_FigText* o)
	{
		if (bgn((ATL.ai*)((nint)o + 136)) <= 0)
		{
			return 0;
		}
		return 1;
	}

	/// <summary>
	/// Same path as ahv, but passes the source record o to ahz with the new block.
	/// </summary>
	internal static unsafe CMITC_FigBase* aid(CMITC_FigText* o)
	{
		CMITC_FigText* fig = (CMITC_FigText*)@new(176u);
		bool done = false;
		CMITC_FigCStrMap* strMap;
		CMITC_FigText* result;
		try
		{
			if (fig != null)
			{
				strMap = (CMITC_FigCStrMap*)((nint)fig + 84);
				*(int*)((nint)strMap + 4) = 0;
				*(int*)((nint)strMap + 16) = 0;
				*(int*)((nint)strMap + 20) = 0;
				result = ahz(fig, o);
				done = true;
			}
			else
			{
				result = null;
				done = true;
			}
		}
		finally {
			if (!done)
			{
				___CxxCallUnwindDelDtor((delegate*<void*, void>)(&wz), (void*)fig);
			}
		}
		return (CMITC_FigBase*)result;
	}

	/// <summary>
	/// Initializes the record through the same aia step used for text records, with no extra fields
	/// of its own.
	/// </summary>
	internal static unsafe void aij(CMITC_FigAttriDef* o)
	{
		aia((CMITC_FigText*)o);
	}

	/// <summary>
	/// Copies only the text part through aib, skipping the copy when o and data are the same
	/// record.
	/// </summary>
	internal static unsafe CMITC_FigAttriDef* aik(CMITC_FigAttriDef* o, CMITC_FigAttriDef* data)
	{
		if (o != data)
		{
			aib((CMITC_FigText*)o, (CMITC_FigText*)data);
		}
		return o;
	}

	internal static unsafe int ail(CMITC_FigAttriDef* o)
	{
		if (bgn((ATL.ai*)((nint)o + 136)) <= 0)
		{
			return 0;
		}
		return 1;
	}

	internal static unsafe BELSAZO_FigType aip(CMITC_FigAttriDef* o)
	{
		return BELSAZO_FigType.AttriDef;
	}
}
