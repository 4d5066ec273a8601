/*
 * Bridges native CMITC_FigStyleMgr calls to the StyleMgr of a VDFUICtrl control. Each method reads
 * the CMITC_FigUtil pointer that air stores at offset 0 of self and follows bck(bcf(atr(...))) to
 * a structure whose byte offset 108 holds a CWinFormsControlSite pointer, from which adc yields
 * the Control. Native arguments are converted on the way in: char* becomes string, int flags
 * become bool, and native style, group and block records become VDF objects through helpers given
 * the control's Creater(). Results are converted on the way out: bool becomes 0 or 1, and read
 * objects and name lists are copied back into native structs and CStringArray. The only state
 * shared between calls is the CMITC_FigUtil pointer in self, so air must set it before any other
 * method runs on the same self.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.VisualC.MFC;
using vDrawUICtrl;

unsafe internal partial class Module1
{
	/// <summary>
	/// Zeroes three 32-bit ints inside the CMITC_FigAttriDef at byte offsets 88, 100 and 104 (84
	/// plus 4, 16 and 20); the bytes between them and every other field are left as they are.
	/// </summary>
	internal static void aiq(CMITC_FigAttriDef *self, uint reserved)
	{
		*(int *)((byte *)self + 84 + 4) = 0;

		*(int *)((byte *)self + 84 + 16) = 0;

		*(int *)((byte *)self + 84 + 20) = 0;
	}

	/// <summary>
	/// Stores pFigUtil in the first pointer-sized slot of self and returns self so the call can be
	/// chained; every other method here reads that slot back, so a CMITC_FigStyleMgr must pass
	/// through this before use.
	/// </summary>
	internal static CMITC_FigStyleMgr *air(CMITC_FigStyleMgr *self, CMITC_FigUtil *pFigUtil)
	{
		*(CMITC_FigUtil **)self = pFigUtil;

		return self;
	}

	/// <summary>
	/// Returns 1 when ExistLayer reports the named layer exists and 0 otherwise; strName must point
	/// at a null-terminated UTF-16 string, which new string copies up to the terminator.
	/// </summary>
	internal static int ait(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		// Walks from the stored CMITC_FigUtil through atr, bcf and bck, then reads the pointer at
		// byte offset 108 of the result as the control site; every method repeats this chain, so a
		// change to the offset must be made in all of them.
		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		// With a null site the control stays null, the cast below passes null through, and the
		// StyleMgr() chain then throws NullReferenceException, so a live site is a precondition of
		// every method here.
		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		// The cast throws InvalidCastException if the site's control is not a VDFUICtrl.
		result = ((VDFUICtrl)control).FigUtil().StyleMgr().ExistLayer(new string(strName));

		byte ret;

		byte value;

		// Maps true to 1 and false to 0 through a byte, so callers only ever see those two values;
		// the same pattern ends each bool-returning method below.
		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Makes the named layer current, returning 1 when SetCurrentLayer succeeds and 0 when it
	/// reports failure.
	/// </summary>
	internal static int aiu(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().SetCurrentLayer(new string(strName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Converts the native layer record with axr using the resolved control's Creater(), passes the
	/// result to AddLayer, and returns 1 or 0 from its result.
	/// </summary>
	internal static int aiv(CMITC_FigStyleMgr *self, CMITC_FigLayerStyle *Layer)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		VDF_FigLayerStyle layerStyle;

		// Conversion must come first because AddLayer takes the managed VDF_FigLayerStyle, not the
		// native pointer.
		layerStyle = axr(Layer, ((VDFUICtrl)control).FigUtil().Creater());

		// Resolves the control again through the same offset-108 chain; this second read sees the
		// site as it stands after axr has run, and the same null precondition applies.
		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().AddLayer(layerStyle);

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Deletes the named layer through DeleteLayer, returning 1 on success and 0 otherwise.
	/// </summary>
	internal static int aiw(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().DeleteLayer(new string(strName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Reads the named layer into the native record; on success ayv copies the managed
	/// VDF_FigLayerStyle into layer and 1 is returned, and on failure 0 is returned and layer is
	/// not written by this method.
	/// </summary>
	internal static int aix(CMITC_FigStyleMgr *self, char *strName, CMITC_FigLayerStyle *layer)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		VDF_FigLayerStyle layerStyle;

		// Starts as null so that ReadLayer, through ref, is the only source of the value handed to
		// ayv.
		layerStyle = null;

		if (((VDFUICtrl)control).FigUtil().StyleMgr().ReadLayer(new string(strName), ref layerStyle))
		{
			ayv(layer, layerStyle);

			return 1;
		}

		return 0;
	}

	/// <summary>
	/// Unlike the other list methods, this one seeds the list passed to GetAllLayer from lstLayer
	/// through ayp instead of starting it empty. Its return value is whatever ayr returns after
	/// writing the names back into lstLayer, not a count from StyleMgr.
	/// </summary>
	internal static int aiy(CMITC_FigStyleMgr *self, CStringArray *lstLayer)
	{
		CWinFormsControlSite *site;

		List<string> names;

		// Runs before the site lookup, so lstLayer is read before the layer names are fetched and
		// later rewritten by ayr.
		names = ayp(lstLayer);

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		((VDFUICtrl)control).FigUtil().StyleMgr().GetAllLayer(ref names);

		return ayr(names, lstLayer);
	}

	/// <summary>
	/// Sets the named layer's color to nColor, which is passed unchanged; this wrapper returns no
	/// status.
	/// </summary>
	internal static void aiz(CMITC_FigStyleMgr *self, char *strName, int nColor)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		((VDFUICtrl)control).FigUtil().StyleMgr().SetLayerColor(new string(strName), nColor);
	}

	/// <summary>
	/// Sets or clears the lock on the named layer; any nonzero bLock means locked, so bLock = 2
	/// gives value 1 and locked = true, while 0 gives false.
	/// </summary>
	internal static void aja(CMITC_FigStyleMgr *self, char *strName, int bLock)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool locked;

		byte flag;

		byte value;

		// The int is narrowed through a byte holding 0 or 1 before it becomes a bool, so only zero
		// versus nonzero matters, not the value itself.
		if (bLock != 0)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		flag = value;

		locked = (flag is not 0 ? true : false);

		((VDFUICtrl)control).FigUtil().StyleMgr().SetLayerLock(new string(strName), locked);
	}

	/// <summary>
	/// Uses the same flag handling as aja for the frozen state: a nonzero bFrozen freezes the named
	/// layer and zero unfreezes it.
	/// </summary>
	internal static void ajb(CMITC_FigStyleMgr *self, char *strName, int bFrozen)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool frozen;

		byte flag;

		byte value;

		if (bFrozen != 0)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		flag = value;

		frozen = (flag is not 0 ? true : false);

		((VDFUICtrl)control).FigUtil().StyleMgr().SetLayerFrozen(new string(strName), frozen);
	}

	/// <summary>
	/// Passes the VdConstPen value straight to SetLayerPenStyle for the named layer; no range check
	/// is done here.
	/// </summary>
	internal static void ajc(CMITC_FigStyleMgr *self, char *strName, VdConstPen PenStyle)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		((VDFUICtrl)control).FigUtil().StyleMgr().SetLayerPenStyle(new string(strName), PenStyle);
	}

	/// <summary>
	/// Passes the VdConstLineWeight value straight to SetLayerLnWt for the named layer.
	/// </summary>
	internal static void ajd(CMITC_FigStyleMgr *self, char *strName, VdConstLineWeight LnWt)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		((VDFUICtrl)control).FigUtil().StyleMgr().SetLayerLnWt(new string(strName), LnWt);
	}

	/// <summary>
	/// Calls UnLockAllLayer with no arguments and needs only the resolved control.
	/// </summary>
	internal static void aje(CMITC_FigStyleMgr *self)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		((VDFUICtrl)control).FigUtil().StyleMgr().UnLockAllLayer();
	}

	/// <summary>
	/// Returns the int from GetLayerIDByName unchanged, so whatever value it uses for a missing
	/// name reaches the caller as is.
	/// </summary>
	internal static int ajf(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		int layerId;

		layerId = ((VDFUICtrl)control).FigUtil().StyleMgr().GetLayerIDByName(new string(strName));

		return layerId;
	}

	/// <summary>
	/// Returns the named layer's VdConstLineWeight exactly as GetLayerLineWeight gives it.
	/// </summary>
	internal static VdConstLineWeight ajh(CMITC_FigStyleMgr *self, char *strLayerName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		VdConstLineWeight lineWeight;

		lineWeight = ((VDFUICtrl)control).FigUtil().StyleMgr().GetLayerLineWeight(new string(strLayerName));

		return lineWeight;
	}

	/// <summary>
	/// Returns 1 if IsLockLayer reports the named layer locked, otherwise 0.
	/// </summary>
	internal static int aji(CMITC_FigStyleMgr *self, char *strLayerName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().IsLockLayer(new string(strLayerName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Returns 1 if IsFrozenLayer reports the named layer frozen, otherwise 0.
	/// </summary>
	internal static int ajj(CMITC_FigStyleMgr *self, char *strLayerName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().IsFrozenLayer(new string(strLayerName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Returns the layer color as a uint by casting the int from GetLayerColor; in an unchecked
	/// context the bits are kept, so -1 becomes 4294967295 and 255 stays 255.
	/// </summary>
	internal static uint ajk(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		int color;

		color = ((VDFUICtrl)control).FigUtil().StyleMgr().GetLayerColor(new string(strName));

		uint ret;

		ret = (uint)color;

		return ret;
	}

	/// <summary>
	/// Passes nColorIndex to SetActiveColorIndex without checking its range.
	/// </summary>
	internal static void ajl(CMITC_FigStyleMgr *self, int nColorIndex)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		((VDFUICtrl)control).FigUtil().StyleMgr().SetActiveColorIndex(nColorIndex);
	}

	/// <summary>
	/// Returns GetActiveColorIndex unchanged; ajl is the matching setter.
	/// </summary>
	internal static int ajm(CMITC_FigStyleMgr *self)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		int colorIndex;

		colorIndex = ((VDFUICtrl)control).FigUtil().StyleMgr().GetActiveColorIndex();

		return colorIndex;
	}

	/// <summary>
	/// Text-style counterpart of ait: returns 1 if ExistTextStyle finds the name, else 0.
	/// </summary>
	internal static int ajo(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().ExistTextStyle(new string(strName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Makes the named text style current, returning 1 or 0 from SetCurrentTextStyle.
	/// </summary>
	internal static int ajp(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().SetCurrentTextStyle(new string(strName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Follows the aiv pattern for text styles: axq converts TxtStyle with the control's Creater(),
	/// the control is resolved again, and AddTextStyle's result becomes 1 or 0.
	/// </summary>
	internal static int ajq(CMITC_FigStyleMgr *self, CMITC_FigTextStyle *TxtStyle)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		VDF_FigTextStyle textStyle;

		textStyle = axq(TxtStyle, ((VDFUICtrl)control).FigUtil().Creater());

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().AddTextStyle(textStyle);

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Deletes the named text style, returning 1 on success and 0 otherwise.
	/// </summary>
	internal static int ajr(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().DeleteTextStyle(new string(strName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// On a successful ReadTextStyle, ayu copies the managed style into sTextStyle and 1 is
	/// returned; otherwise 0 is returned and sTextStyle is not written here.
	/// </summary>
	internal static int ajs(CMITC_FigStyleMgr *self, char *strName, CMITC_FigTextStyle *sTextStyle)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		VDF_FigTextStyle textStyle;

		textStyle = null;

		if (((VDFUICtrl)control).FigUtil().StyleMgr().ReadTextStyle(new string(strName), ref textStyle))
		{
			ayu(sTextStyle, textStyle);

			return 1;
		}

		return 0;
	}

	/// <summary>
	/// Fills lstTextStyle with the text style names through ayr and returns the count from
	/// GetAllTextStyle; the list starts empty, so only names from GetAllTextStyle reach ayr.
	/// </summary>
	internal static int ajt(CMITC_FigStyleMgr *self, CStringArray *lstTextStyle)
	{
		CWinFormsControlSite *site;

		List<string> names;

		names = new List<string>();

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		int count;

		count = ((VDFUICtrl)control).FigUtil().StyleMgr().GetAllTextStyle(ref names);

		// The value ayr returns is not used here; the method's result is the count from
		// GetAllTextStyle.
		ayr(names, lstTextStyle);

		return count;
	}

	/// <summary>
	/// Dimension-style counterpart of ait, returning 1 or 0 from ExistDimStyle.
	/// </summary>
	internal static int ajv(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().ExistDimStyle(new string(strName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Makes the named dimension style current through SetCurrentDimStyle, returning 1 on success
	/// and 0 otherwise.
	/// </summary>
	internal static int ajw(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().SetCurrentDimStyle(new string(strName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Follows the aiv pattern for dimension styles: axs converts the native CMITC_FigDimStyle with
	/// Creater(), the control is resolved again, and AddDimStyle's result becomes 1 or 0.
	/// </summary>
	internal static int ajx(CMITC_FigStyleMgr *self, CMITC_FigDimStyle *TxtStyle)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		VDF_FigDimStyle dimStyle;

		dimStyle = axs(TxtStyle, ((VDFUICtrl)control).FigUtil().Creater());

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().AddDimStyle(dimStyle);

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Deletes the named dimension style, returning 1 on success and 0 otherwise.
	/// </summary>
	internal static int ajy(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().DeleteDimStyle(new string(strName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// On a successful ReadDimStyle, ayw copies the managed style into sDimStyle and 1 is returned;
	/// otherwise 0 is returned and sDimStyle is left unwritten here.
	/// </summary>
	internal static int ajz(CMITC_FigStyleMgr *self, char *strName, CMITC_FigDimStyle *sDimStyle)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		VDF_FigDimStyle dimStyle;

		dimStyle = null;

		if (((VDFUICtrl)control).FigUtil().StyleMgr().ReadDimStyle(new string(strName), ref dimStyle))
		{
			ayw(sDimStyle, dimStyle);

			return 1;
		}

		return 0;
	}

	/// <summary>
	/// Writes all dimension style names into lstDimStyle through ayr and returns GetAllDimStyle's
	/// count, in the same way as ajt.
	/// </summary>
	internal static int aka(CMITC_FigStyleMgr *self, CStringArray *lstDimStyle)
	{
		CWinFormsControlSite *site;

		List<string> names;

		names = new List<string>();

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		int count;

		count = ((VDFUICtrl)control).FigUtil().StyleMgr().GetAllDimStyle(ref names);

		ayr(names, lstDimStyle);

		return count;
	}

	/// <summary>
	/// Applies dScaleFactor through SetDimScale to the styles named in lstStyle, which ayp converts
	/// to a managed list; no status is returned.
	/// </summary>
	internal static void akb(CMITC_FigStyleMgr *self, double dScaleFactor, CStringArray *lstStyle)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		((VDFUICtrl)control).FigUtil().StyleMgr().SetDimScale(dScaleFactor, ayp(lstStyle));
	}

	/// <summary>
	/// Converts GroupD with axo and the control's Creater(), turns bDeleteItem into a bool,
	/// resolves the control again, and returns 1 or 0 from AddGroup.
	/// </summary>
	internal static int akc(CMITC_FigStyleMgr *self, CMITC_FigGroup *GroupD, int bDeleteItem)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		VDF_FigGroup group;

		group = axo(GroupD, ((VDFUICtrl)control).FigUtil().Creater());

		bool deleteItem;

		// A direct nonzero test that gives the same result as the byte narrowing in aja:
		// bDeleteItem = -1 or 5 both give true.
		deleteItem = (bDeleteItem is not 0 ? true : false);

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().AddGroup(group, deleteItem);

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Returns 1 if ExistGroup finds the named group, otherwise 0.
	/// </summary>
	internal static int akd(CMITC_FigStyleMgr *self, char *strGroup)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().ExistGroup(new string(strGroup));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Reads the named group with two filter flags, each true for any nonzero int. On success it
	/// returns whatever ayj returns after copying into GroupD, not a fixed 1; on failure it returns
	/// 0.
	/// </summary>
	internal static int ake(CMITC_FigStyleMgr *self, char *strGroup, CMITC_FigGroup *GroupD, int bGetDeleted, int bGetInvisible)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		VDF_FigGroup group;

		group = null;

		bool getDeleted;

		getDeleted = (bGetDeleted is not 0 ? true : false);

		bool getInvisible;

		getInvisible = (bGetInvisible is not 0 ? true : false);

		if (((VDFUICtrl)control).FigUtil().StyleMgr().ReadGroup(new string(strGroup), ref group, getDeleted, getInvisible))
		{
			return ayj(GroupD, group);
		}

		return 0;
	}

	/// <summary>
	/// Lists all group names into arName through ayr and returns ReadAllGroup's count.
	/// </summary>
	internal static int akf(CMITC_FigStyleMgr *self, CStringArray *arrName)
	{
		CWinFormsControlSite *site;

		List<string> names;

		names = new List<string>();

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		int count;

		count = ((VDFUICtrl)control).FigUtil().StyleMgr().ReadAllGroup(ref names);

		ayr(names, arrName);

		return count;
	}

	/// <summary>
	/// Deletes the named group; a nonzero bDeleteItem becomes true through the byte pattern and is
	/// passed to DeleteGroup, whose result is returned as 1 or 0.
	/// </summary>
	internal static int akg(CMITC_FigStyleMgr *self, char *strGroup, int bDeleteItem)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool deleteItem;

		byte flag;

		byte flagValue;

		if (bDeleteItem != 0)
		{
			flagValue = (byte)1;
		}
		else
		{
			flagValue = (byte)0;
		}

		flag = flagValue;

		deleteItem = (flag is not 0 ? true : false);

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().DeleteGroup(new string(strGroup), deleteItem);

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Builds a group named strGroup from the figure IDs in arFigID, which aym converts; each of
	/// the three int flags maps nonzero to true, and strDes is copied to a string for the call.
	/// </summary>
	internal static int akh(CMITC_FigStyleMgr *self, char *strGroup, CMITC_FigIDList *arFigID, int bReplace, int bDeleteOnlItem, char *strDes, int bSlectEnable)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool replace;

		bool deleteOnlyItem;

		bool selectEnable;

		byte selectFlag;

		byte selectValue;

		// The flags are converted in reverse parameter order; each conversion is independent, so
		// the order does not change the values passed.
		if (bSlectEnable != 0)
		{
			selectValue = (byte)1;
		}
		else
		{
			selectValue = (byte)0;
		}

		selectFlag = selectValue;

		selectEnable = (selectFlag is not 0 ? true : false);

		byte deleteFlag;

		byte deleteValue;

		if (bDeleteOnlItem != 0)
		{
			deleteValue = (byte)1;
		}
		else
		{
			deleteValue = (byte)0;
		}

		deleteFlag = deleteValue;

		deleteOnlyItem = (deleteFlag is not 0 ? true : false);

		byte replaceFlag;

		byte replaceValue;

		if (bReplace != 0)
		{
			replaceValue = (byte)1;
		}
		else
		{
			replaceValue = (byte)0;
		}

		replaceFlag = replaceValue;

		replace = (replaceFlag is not 0 ? true : false);

		bool result;

		// C# evaluates arguments left to right, so the group name string is built before aym
		// converts the ID list, and strDes is copied after it.
		result = ((VDFUICtrl)control).FigUtil().StyleMgr().MakeGroupByID(new string(strGroup), aym(arFigID), replace, deleteOnlyItem, new string(strDes), selectEnable);

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Calls DeleteAllGroup with bDeleteItem as a bool (any nonzero is true) and returns 1 or 0.
	/// </summary>
	internal static int aki(CMITC_FigStyleMgr *self, int bDeleteItem)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool deleteItem;

		deleteItem = (bDeleteItem is not 0 ? true : false);

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().DeleteAllGroup(deleteItem);

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Follows the aiv pattern for blocks: axp converts BlockData with Creater(), the control is
	/// resolved again, and AddBlock's result becomes 1 or 0.
	/// </summary>
	internal static int akj(CMITC_FigStyleMgr *self, CMITC_FigBlock *BlockData)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		VDF_FigBlock block;

		block = axp(BlockData, ((VDFUICtrl)control).FigUtil().Creater());

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().AddBlock(block);

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Returns 1 if ExistBlock finds a block with the given name, otherwise 0.
	/// </summary>
	internal static int akk(CMITC_FigStyleMgr *self, char *BlcokName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().ExistBlock(new string(BlcokName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Reads the named block with both flags as bools; on success it returns the value from ayk,
	/// which copies the block into BlockData, and otherwise it returns 0.
	/// </summary>
	internal static int akl(CMITC_FigStyleMgr *self, char *BlcokName, CMITC_FigBlock *BlockData, int bGetDeleted, int bGetInvisible)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		VDF_FigBlock block;

		block = null;

		bool getDeleted;

		getDeleted = (bGetDeleted is not 0 ? true : false);

		bool getInvisible;

		getInvisible = (bGetInvisible is not 0 ? true : false);

		if (((VDFUICtrl)control).FigUtil().StyleMgr().ReadBlock(new string(BlcokName), ref block, getDeleted, getInvisible))
		{
			return ayk(BlockData, block);
		}

		return 0;
	}

	/// <summary>
	/// Lists all block names into arNames through ayr and returns ReadAllBlock's count.
	/// </summary>
	internal static int akm(CMITC_FigStyleMgr *self, CStringArray *arNames)
	{
		CWinFormsControlSite *site;

		List<string> names;

		names = new List<string>();

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		int count;

		count = ((VDFUICtrl)control).FigUtil().StyleMgr().ReadAllBlock(ref names);

		ayr(names, arNames);

		return count;
	}

	/// <summary>
	/// Deletes the named block; OnlyRemobeItem and bCopyToDoc each become true for any nonzero int.
	/// They are converted in reverse order but passed to DeleteBlock in parameter order.
	/// </summary>
	internal static int akn(CMITC_FigStyleMgr *self, char *BlcokName, int OnlyRemobeItem, int bCopyToDoc)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool copyToDoc;

		bool onlyRemoveItem;

		byte copyFlag;

		byte copyValue;

		if (bCopyToDoc != 0)
		{
			copyValue = (byte)1;
		}
		else
		{
			copyValue = (byte)0;
		}

		copyFlag = copyValue;

		copyToDoc = (copyFlag is not 0 ? true : false);

		byte removeFlag;

		byte removeValue;

		if (OnlyRemobeItem != 0)
		{
			removeValue = (byte)1;
		}
		else
		{
			removeValue = (byte)0;
		}

		removeFlag = removeValue;

		onlyRemoveItem = (removeFlag is not 0 ? true : false);

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().DeleteBlock(new string(BlcokName), onlyRemoveItem, copyToDoc);

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Makes a block named strBlockName from the figures in aFigureID; this overload gives no
	/// insertion point, unlike the one below.
	/// </summary>
	internal static int akp(CMITC_FigStyleMgr *self, CMITC_FigIDList *aFigureID, char *strBlockName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().MakeBlock(aym(aFigureID), new string(strBlockName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Overload that also passes an insertion point: aww converts insetPT into a CVDFPoint before
	/// the control is resolved, and MakeBlock's result becomes 1 or 0.
	/// </summary>
	internal static int akp(CMITC_FigStyleMgr *self, CMITC_FigIDList *aFigureID, char *strBlockName, CMITC_FigPoint3D *insetPT)
	{
		CWinFormsControlSite *site;

		CVDFPoint insertPoint;

		insertPoint = aww(insetPT);

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().MakeBlock(aym(aFigureID), new string(strBlockName), insertPoint);

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Returns the int from GetBlockIDByName unchanged.
	/// </summary>
	internal static int akq(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		int blockId;

		blockId = ((VDFUICtrl)control).FigUtil().StyleMgr().GetBlockIDByName(new string(strName));

		return blockId;
	}

	/// <summary>
	/// Writes the figures in aFigureID as a block through WriteBlock, passing dX and dY unchanged
	/// along with strPath and strName as strings; returns 1 on success and 0 otherwise.
	/// </summary>
	internal static int aks(CMITC_FigStyleMgr *self, CMITC_FigIDList *aFigureID, double dX, double dY, char *strPath, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().WriteBlock(aym(aFigureID), dX, dY, new string(strPath), new string(strName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Returns 1 if ExistLayout finds the named layout, otherwise 0.
	/// </summary>
	internal static int aku(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().ExistLayout(new string(strName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Makes the named layout current, returning 1 or 0 from SetCurrentLayout.
	/// </summary>
	internal static int akv(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().SetCurrentLayout(new string(strName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}

	/// <summary>
	/// Adds a layout by name only; unlike the other add methods it converts no native record, so
	/// the control is resolved once.
	/// </summary>
	internal static int akw(CMITC_FigStyleMgr *self, char *strName)
	{
		CWinFormsControlSite *site;

		site = *(CWinFormsControlSite **)((byte *)bck(bcf(atr(*(CMITC_FigUtil **)self))) + 108);

		Control control;

		control = null;

		if (site != null)
		{
			control = adc(site);
		}

		bool result;

		result = ((VDFUICtrl)control).FigUtil().StyleMgr().AddLayout(new string(strName));

		byte ret;

		byte value;

		if (result)
		{
			value = (byte)1;
		}
		else
		{
			value = (byte)0;
		}

		ret = value;

		return (int)ret;
	}
}
