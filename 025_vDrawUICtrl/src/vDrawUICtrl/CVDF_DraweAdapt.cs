/*
 * Translates between the application's figure objects and entities of the active drawing document,
 * in both directions. The public entry points find an entity by numeric ID through its hexadecimal
 * handle, then branch on the figure type to a per-type Draw, UpData or Read helper. A Draw helper
 * creates the entity from its defining geometry, then calls the matching UpData helper with
 * bCallByDraw set, so that geometry is not written a second time. The UpData helpers go through
 * the shared UpDataEntity, which copies the common properties and writes the entity's ID back into
 * the figure. The Read helpers build a new figure, fill its common part with ReadEntity, then add
 * the type-specific fields. Colors and hatch settings go through shared converters that both
 * directions use.
 */
using System;
using MiviTro.Professional.Constants;

namespace vDrawUICtrl
{
	/// <summary>
	/// Adapter between the application's figure objects (VDF_Fig*) and MiviTro document
	/// entities. The numeric ID used throughout is the entity handle read as hexadecimal, so IDs
	/// and handles convert both ways without a lookup table.
	/// </summary>
	internal class CVDF_DraweAdapt
	{
		/// <summary>
		/// Reads the handle as hexadecimal, so "1A" gives 26. Any parse failure gives 0, so 0 also
		/// means "no ID": a null or non-hex string, or more than eight hex digits, which overflows
		/// an int. AllowHexSpecifier does not accept a "0x" prefix.
		/// </summary>
		public static int GetIDFromHandle(string strHandle)
		{
			int num;
			try
			{
				int num1 = int.Parse(strHandle, System.Globalization.NumberStyles.AllowHexSpecifier);
				num = num1;
			}
			catch (System.Exception exception)
			{
				num = 0;
			}
			return num;
		}

		/// <summary>
		/// Only vdPrimary objects carry a handle. A null object, any other type, or an exception
		/// while reading the handle gives 0, the same value GetIDFromHandle returns for a bad
		/// handle.
		/// </summary>
		public static int GetIDFromObject(object obj)
		{
			int num;
			try
			{
				if (obj != null)
				{
					if (obj is VDrawI5.vdPrimary)
					{
						num = CVDF_DraweAdapt.GetIDFromHandle((obj as VDrawI5.vdPrimary).Handle);
					}
					else
					{
						num = 0;
					}
				}
				else
				{
					num = 0;
				}
			}
			catch (System.Exception exception)
			{
				num = 0;
			}
			return num;
		}

		/// <summary>
		/// Inverse of GetIDFromHandle. "X" gives uppercase hex without leading zeros, so 26 becomes
		/// "1A". A negative ID is formatted as its two's-complement bits, so -1 becomes "FFFFFFFF".
		/// </summary>
		public static string GetHandleFromID(int nID)
		{
			string str;
			try
			{
				str = nID.ToString("X");
			}
			catch (System.Exception exception)
			{
				str = "";
			}
			return str;
		}

		/// <summary>
		/// Returns the handle string unchanged, with no round trip through an ID. A null object or
		/// one that is not a vdPrimary gives an empty string.
		/// </summary>
		public static string GetHandleFromObject(object obj)
		{
			string str;
			try
			{
				if (obj != null)
				{
					if (obj is VDrawI5.vdPrimary)
					{
						str = (obj as VDrawI5.vdPrimary).Handle;
					}
					else
					{
						str = "";
					}
				}
				else
				{
					str = "";
				}
			}
			catch (System.Exception exception)
			{
				str = "";
			}
			return str;
		}

		/// <summary>
		/// Convenience overload that draws into the entity collection of the control's active
		/// document and returns the new entity's ID, or 0.
		/// </summary>
		public static int DrawEntity(VDF_FigBase fig, CVDFUtil pUtil)
		{
			VDrawI5.vdEntities entities = ((VDrawI5.vdDocument)pUtil.PVDFCtrl().ActiveDocument).Entities;
			return CVDF_DraweAdapt.DrawEntity(fig, ref entities, pUtil);
		}

		/// <summary>
		/// Dispatches on the reported figure type. If the object's class does not match that type,
		/// the "as" cast yields null, and the Draw helper's null check then returns 0. Types with
		/// no branch also give 0.
		/// </summary>
		public static int DrawEntity(VDF_FigBase fig, ref VDrawI5.vdEntities Entities, CVDFUtil pUtil)
		{
			int num;
			if (fig.GetFigType() == VDF_FigType.FIG_LINE)
			{
				num = CVDF_DraweAdapt.DrawLine(fig as VDF_FigLine, ref Entities, pUtil);
			}
			else if (fig.GetFigType() == VDF_FigType.FIG_ARC)
			{
				num = CVDF_DraweAdapt.DrawArc(fig as VDF_FigArc, ref Entities, pUtil);
			}
			else if (fig.GetFigType() == VDF_FigType.FIG_CICLE)
			{
				num = CVDF_DraweAdapt.DrawCircle(fig as VDF_FigCircle, ref Entities, pUtil);
			}
			else if (fig.GetFigType() == VDF_FigType.FIG_ELLIPS)
			{
				num = CVDF_DraweAdapt.DrawEllipse(fig as VDF_FigEllipse, ref Entities, pUtil);
			}
			else if (fig.GetFigType() == VDF_FigType.FIG_POLY)
			{
				num = CVDF_DraweAdapt.DrawPolyLine(fig as VDF_FigPolyLine, ref Entities, pUtil);
			}
			else if (fig.GetFigType() == VDF_FigType.FIG_RECT)
			{
				num = CVDF_DraweAdapt.DrawRect(fig as VDF_FigRect, ref Entities, pUtil);
			}
			else if (fig.GetFigType() == VDF_FigType.FIG_TEXT)
			{
				num = CVDF_DraweAdapt.DrawText(fig as VDF_FigText, ref Entities, pUtil);
			}
			else if (fig.GetFigType() == VDF_FigType.FIG_MTEXT)
			{
				num = CVDF_DraweAdapt.DrawMText(fig as VDF_FigMText, ref Entities, pUtil);
			}
			else if (fig.GetFigType() == VDF_FigType.FIG_DIM)
			{
				num = CVDF_DraweAdapt.DrawDim(fig as VDF_FigDim, ref Entities, pUtil);
			}
			else if (fig.GetFigType() == VDF_FigType.FIG_INSERT)
			{
				num = CVDF_DraweAdapt.DrawInsert(fig as VDF_FigInsert, ref Entities, pUtil);
			}
			else if (fig.GetFigType() == VDF_FigType.FIG_ATTRIDEF)
			{
				num = CVDF_DraweAdapt.DrawAttiDef(fig as VDF_FigAttriDef, ref Entities, pUtil);
			}
			else
			{
				num = 0;
			}
			return num;
		}

		/// <summary>
		/// Maps an existing, non-deleted entity back to a figure type without reading it. Class
		/// tests run first. Multi-line text and attribute definitions are then recognized by their
		/// Type string, after the vdText test.
		/// </summary>
		public static VDF_FigType GetFigType(int nID, CVDFUtil pUtil)
		{
			VDF_FigType vDFFigType;
			VDrawI5.vdFigure obj1 = CVDF_DraweAdapt.GetFromID(nID, pUtil.PVDFCtrl().ActiveDocument);
			if (obj1 != null)
			{
				if (obj1 is VDrawI5.vdLine)
				{
					vDFFigType = VDF_FigType.FIG_LINE;
				}
				else if (obj1 is VDrawI5.vdEllipse)
				{
					vDFFigType = VDF_FigType.FIG_ELLIPS;
				}
				else if (obj1 is VDrawI5.vdRect)
				{
					vDFFigType = VDF_FigType.FIG_RECT;
				}
				else if (obj1 is VDrawI5.vdPolyline)
				{
					vDFFigType = VDF_FigType.FIG_POLY;
				}
				else if (obj1 is VDrawI5.vdCircle)
				{
					vDFFigType = VDF_FigType.FIG_CICLE;
				}
				else if (obj1 is VDrawI5.vdArc)
				{
					vDFFigType = VDF_FigType.FIG_ARC;
				}
				else if (obj1 is VDrawI5.vdDimension)
				{
					vDFFigType = VDF_FigType.FIG_DIM;
				}
				else if (obj1 is VDrawI5.vdInsert)
				{
					vDFFigType = VDF_FigType.FIG_INSERT;
				}
				else if (obj1 is VDrawI5.vdText)
				{
					vDFFigType = VDF_FigType.FIG_TEXT;
				}
				else if (obj1.Type == "VDMTEXT")
				{
					vDFFigType = VDF_FigType.FIG_MTEXT;
				}
				else if (obj1.Type != "VDATTRIBDEF")
				{
					vDFFigType = VDF_FigType.FIG_NULL;
				}
				else
				{
					vDFFigType = VDF_FigType.FIG_ATTRIDEF;
				}
			}
			else
			{
				vDFFigType = VDF_FigType.FIG_NULL;
			}
			return vDFFigType;
		}

		/// <summary>
		/// Returns null when no figure is found for the ID, when the deleted or visible filters
		/// reject it, or when its type has no Read helper. Each Read helper's bool result is
		/// discarded, and the figure it created is returned as is.
		/// </summary>
		public static VDF_FigBase ReadEntity(int nID, CVDFUtil pUtil, bool bGetDelete, bool bGetInvisible)
		{
			VDF_FigBase vDFFigBase = null;
			VDrawI5.vdFigure obj1 = CVDF_DraweAdapt.GetFromID(nID, pUtil.PVDFCtrl().ActiveDocument);
			if (obj1 != null)
			{
				// bGetDelete and bGetInvisible relax the filters: true means a deleted or hidden
				// entity is still read.
				if (bGetDelete || !obj1.Deleted)
				{
					if (bGetInvisible || obj1.Visible)
					{
						if (obj1 is VDrawI5.vdLine)
						{
							CVDF_DraweAdapt.ReadLine(obj1, out vDFFigBase);
						}
						else if (obj1 is VDrawI5.vdEllipse)
						{
							CVDF_DraweAdapt.ReadEllipse(obj1, out vDFFigBase);
						}
						else if (obj1 is VDrawI5.vdRect)
						{
							CVDF_DraweAdapt.ReadRect(obj1, out vDFFigBase);
						}
						else if (obj1 is VDrawI5.vdPolyline)
						{
							CVDF_DraweAdapt.ReadPolyLine(obj1, out vDFFigBase);
						}
						else if (obj1 is VDrawI5.vdCircle)
						{
							CVDF_DraweAdapt.ReadCircle(obj1, out vDFFigBase);
						}
						else if (obj1 is VDrawI5.vdArc)
						{
							CVDF_DraweAdapt.ReadArc(obj1, out vDFFigBase);
						}
						else if (obj1 is VDrawI5.vdDimension)
						{
							CVDF_DraweAdapt.ReadDim(obj1, out vDFFigBase);
						}
						else if (obj1 is VDrawI5.vdInsert)
						{
							CVDF_DraweAdapt.ReadInsert(obj1, out vDFFigBase);
						}
						else if (obj1 is VDrawI5.vdText)
						{
							CVDF_DraweAdapt.ReadText(obj1, out vDFFigBase);
						}
						else if (obj1.Type == "VDMTEXT")
						{
							CVDF_DraweAdapt.ReadMText(obj1, out vDFFigBase);
						}
						else if (obj1.Type == "VDATTRIBDEF")
						{
							CVDF_DraweAdapt.ReadAttriDef(obj1, out vDFFigBase);
						}
					}
				}
			}
			return vDFFigBase;
		}

		/// <summary>
		/// Writes a figure onto an existing entity with bCallByDraw false, so geometry is
		/// overwritten along with the other properties. Returns false if no figure exists for the
		/// ID or the entity's kind does not match the figure type.
		/// </summary>
		public static bool UpDataEntity(int nID, VDF_FigBase fig, CVDFUtil pUtil)
		{
			bool flag;
			VDrawI5.vdFigure obj1 = CVDF_DraweAdapt.GetFromID(nID, pUtil.PVDFCtrl().ActiveDocument);
			if (obj1 != null)
			{
				if (fig.GetFigType() == VDF_FigType.FIG_LINE)
				{
					flag = CVDF_DraweAdapt.UpDataLine(fig as VDF_FigLine, ref obj1, pUtil, false);
				}
				else if (fig.GetFigType() == VDF_FigType.FIG_ARC)
				{
					flag = CVDF_DraweAdapt.UpDataArc(fig as VDF_FigArc, ref obj1, pUtil, false);
				}
				else if (fig.GetFigType() == VDF_FigType.FIG_CICLE)
				{
					flag = CVDF_DraweAdapt.UpDataCircle(fig as VDF_FigCircle, ref obj1, pUtil, false);
				}
				else if (fig.GetFigType() == VDF_FigType.FIG_ELLIPS)
				{
					flag = CVDF_DraweAdapt.UpDataEllipse(fig as VDF_FigEllipse, ref obj1, pUtil, false);
				}
				else if (fig.GetFigType() == VDF_FigType.FIG_POLY)
				{
					flag = CVDF_DraweAdapt.UpDataPolyLine(fig as VDF_FigPolyLine, ref obj1, pUtil, false);
				}
				else if (fig.GetFigType() == VDF_FigType.FIG_RECT)
				{
					flag = CVDF_DraweAdapt.UpDataRect(fig as VDF_FigRect, ref obj1, pUtil, false);
				}
				else if (fig.GetFigType() == VDF_FigType.FIG_TEXT)
				{
					flag = CVDF_DraweAdapt.UpDataText(fig as VDF_FigText, ref obj1, pUtil, false);
				}
				else if (fig.GetFigType() == VDF_FigType.FIG_MTEXT)
				{
					// Multi-line text and attribute definitions are updated through the managed
					// wrapper object, after the Type string confirms the kind.
					if (obj1.Type != "VDMTEXT")
					{
						flag = false;
					}
					else
					{
						MiviTro.Professional.vdFigures.vdMText vdMText = obj1.WrapperObject;
						flag = CVDF_DraweAdapt.UpDataMText(fig as VDF_FigMText, ref vdMText, pUtil, false);
					}
				}
				else if (fig.GetFigType() == VDF_FigType.FIG_ATTRIDEF)
				{
					if (obj1.Type != "VDATTRIBDEF")
					{
						flag = false;
					}
					else
					{
						MiviTro.Professional.vdFigures.vdAttribDef vdDef = obj1.WrapperObject;
						flag = CVDF_DraweAdapt.UpDataAttiDef(fig as VDF_FigAttriDef, ref vdDef, pUtil, false);
					}
				}
				else if (fig.GetFigType() != VDF_FigType.FIG_DIM)
				{
					// FIG_INSERT goes to UpDataInsert. Any remaining type, including FIG_NULL,
					// gives false.
					flag = (fig.GetFigType() != VDF_FigType.FIG_INSERT ? false : CVDF_DraweAdapt.UpDataInsert(fig as VDF_FigInsert, ref obj1, pUtil, false));
				}
				else
				{
					flag = CVDF_DraweAdapt.UpDataDim(fig as VDF_FigDim, ref obj1, pUtil, false);
				}
			}
			else
			{
				flag = false;
			}
			return flag;
		}

		/// <summary>
		/// Both arguments must be non-null. The COM color is unwrapped to its IvdColor form and
		/// passed to the private reader.
		/// </summary>
		public static bool GetFromVDColor(VDrawI5.vdColor vdData, ref VDF_FigColor color)
		{
			bool flag;
			if ((vdData == null ? false : color != null))
			{
				MiviTro.Professional.vdObjects.IvdColor pColor = (MiviTro.Professional.vdObjects.IvdColor)vdData.WrapperObject;
				flag = CVDF_DraweAdapt.GetFromVDColor(pColor, ref color);
			}
			else
			{
				flag = false;
			}
			return flag;
		}

		/// <summary>
		/// Same null rule as GetFromVDColor. The COM color object is modified through its IvdColor
		/// wrapper, so the change lands on the entity that owns it.
		/// </summary>
		public static bool Convert2VDColor(VDF_FigColor color, VDrawI5.vdColor vdData)
		{
			bool flag;
			if ((vdData == null ? false : color != null))
			{
				MiviTro.Professional.vdObjects.IvdColor pColor = (MiviTro.Professional.vdObjects.IvdColor)vdData.WrapperObject;
				flag = CVDF_DraweAdapt.Convert2VDColor(color, ref pColor);
			}
			else
			{
				flag = false;
			}
			return flag;
		}

		/// <summary>
		/// Returns null for an unknown handle, for a primary that is not a figure, and for a
		/// deleted figure. Callers can therefore treat null as "nothing drawable here".
		/// </summary>
		public static VDrawI5.vdFigure GetFromID(int nID, VDrawI5.vdDocument doc)
		{
			VDrawI5.vdFigure vdFigure;
			VDrawI5.vdPrimary primaryFromID = CVDF_DraweAdapt.GetPrimaryFromID(nID, doc);
			if (primaryFromID != null)
			{
				VDrawI5.vdPrimary vdPrimary = primaryFromID;
				if (!(vdPrimary is VDrawI5.vdFigure) || vdPrimary.Deleted)
				{
					vdFigure = null;
				}
				else
				{
					vdFigure = vdPrimary as VDrawI5.vdFigure;
				}
			}
			else
			{
				vdFigure = null;
			}
			return vdFigure;
		}

		/// <summary>
		/// Converts the ID to a handle string and asks the document. Unlike GetFromID, this applies
		/// no figure-type or Deleted filter.
		/// </summary>
		public static VDrawI5.vdPrimary GetPrimaryFromID(int nID, VDrawI5.vdDocument doc)
		{
			VDrawI5.vdPrimary vdPrimary;
			VDrawI5.vdPrimary vdPrimary1 = doc.GetFromHandle(CVDF_DraweAdapt.GetHandleFromID(nID));
			if (vdPrimary1 != null)
			{
				vdPrimary = vdPrimary1;
			}
			else
			{
				vdPrimary = null;
			}
			return vdPrimary;
		}

		/// <summary>
		/// Same filtering as GetFromID, but starts from a handle string. The attribute-definition
		/// and multi-line text updaters use it to reach the COM view of a managed entity.
		/// </summary>
		public static VDrawI5.vdFigure GetFromHandle(string strHandle, VDrawI5.vdDocument doc)
		{
			VDrawI5.vdFigure vdFigure;
			VDrawI5.vdPrimary vdPrimary = doc.GetFromHandle(strHandle);
			if (vdPrimary != null)
			{
				VDrawI5.vdPrimary vdPrimary1 = vdPrimary;
				if (!(vdPrimary1 is VDrawI5.vdFigure) || vdPrimary1.Deleted)
				{
					vdFigure = null;
				}
				else
				{
					vdFigure = vdPrimary1 as VDrawI5.vdFigure;
				}
			}
			else
			{
				vdFigure = null;
			}
			return vdFigure;
		}

		/// <summary>
		/// Creates a fresh managed color and fills it. A null figure color gives null, which
		/// AddHatch then assigns directly to the hatch color properties.
		/// </summary>
		public static MiviTro.Professional.vdObjects.vdColor Convert2VDColor(VDF_FigColor color)
		{
			MiviTro.Professional.vdObjects.vdColor vdColor;
			MiviTro.Professional.vdObjects.vdColor vdColor1 = new MiviTro.Professional.vdObjects.vdColor();
			MiviTro.Professional.vdObjects.IvdColor vdColor2 = vdColor1;
			if (!CVDF_DraweAdapt.Convert2VDColor(color, ref vdColor2))
			{
				vdColor = null;
			}
			else
			{
				vdColor = vdColor1;
			}
			return vdColor;
		}

		/// <summary>
		/// Mode precedence is ByBlock, then ByLayer, then RGB, and finally the palette index when
		/// IsByIndex is set. Transparency is written in every non-null case. Values are cast to
		/// byte and short with no range check.
		/// </summary>
		private static bool Convert2VDColor(VDF_FigColor color, ref MiviTro.Professional.vdObjects.IvdColor pColor)
		{
			bool flag;
			if ((pColor == null ? true : color == null))
			{
				flag = false;
			}
			else
			{
				if (color.IsByBlock())
				{
					pColor.ByBlock = true;
				}
				else if (color.IsByLayer())
				{
					pColor.ByLayer = true;
				}
				else if (!color.IsByIndex())
				{
					pColor.FromRGB((byte)color.GetRVal(), (byte)color.GetGVal(), (byte)color.GetBVal());
				}
				else
				{
					pColor.ColorIndex = (short)color.GetColorIndex();
				}
				pColor.AlphaBlending = (byte)color.GetTransParent();
				flag = true;
			}
			return flag;
		}

		/// <summary>
		/// Checks ByLayer, then ByBlock, then RGB, then index. In the layer, block and index modes
		/// the resolved RGB is stored as well, so the figure keeps a concrete color. The color
		/// argument itself is not null-checked here.
		/// </summary>
		private static bool GetFromVDColor(MiviTro.Professional.vdObjects.IvdColor pColor, ref VDF_FigColor color)
		{
			bool flag;
			if (pColor == null)
			{
				flag = false;
			}
			else
			{
				if (pColor.ByLayer)
				{
					color.SetByLayer();
					color.SetRGBVal(pColor.Red, pColor.Green, pColor.Blue);
				}
				else if (pColor.ByBlock)
				{
					color.SetByBlock();
					color.SetRGBVal(pColor.Red, pColor.Green, pColor.Blue);
				}
				else if (!pColor.ByColorIndex)
				{
					color.SetByRGBVal(pColor.Red, pColor.Green, pColor.Blue);
				}
				else
				{
					color.SetByIndex(pColor.ColorIndex);
					color.SetRGBVal(pColor.Red, pColor.Green, pColor.Blue);
				}
				color.SetTransParent(pColor.AlphaBlending);
				flag = true;
			}
			return flag;
		}

		/// <summary>
		/// Copies the properties shared by all figure types. It runs after the type-specific
		/// fields, and its final step stores the entity's ID in data.m_nID. Most Draw helpers
		/// return that field as the new ID.
		/// </summary>
		private static bool UpDataEntity(VDF_FigBase data, ref VDrawI5.vdFigure vdFig, CVDFUtil pUtil)
		{
			bool flag;
			if ((data == null ? true : vdFig == null))
			{
				flag = false;
			}
			else
			{
				vdFig.ToolTip = data.m_strToolTip;
				vdFig.PenStyle = (VDrawI5.VdConstPen)data.m_PenStyle;
				vdFig.PenWidth = data.m_dPenWidth;
				vdFig.LineWeight = (VDrawI5.VdConstLineWeight)data.m_LineWeight;
				vdFig.LineTypeScale = data.m_LineTypeScale;
				vdFig.Label = data.m_strLable;
				// The figure's delete flag is written straight to the entity. Once it is set,
				// GetFromID and ReadEntity no longer find the entity.
				vdFig.Deleted = data.m_bDelete;
				vdFig.HighLight = (VDrawI5.VdConstHighLight)data.m_HighLight;
				// The layer changes only when a name is given and that layer exists in the
				// document. Otherwise the entity keeps its current layer.
				if ((data.m_strLayerName.Length <= 0 ? false : ((VDrawI5.vdDocument)pUtil.PVDFCtrl().ActiveDocument).Layers.FindName(data.m_strLayerName) != null))
				{
					vdFig.LayerName = data.m_strLayerName;
				}
				// The conversion result is ignored. A null m_Color leaves the pen color as it was.
				CVDF_DraweAdapt.Convert2VDColor(data.m_Color, vdFig.PenColor);
				vdFig.ExtrusionVector = CVDFDataTool.PointToObject(data.m_ExtrusionVector);
				// Extended properties are rebuilt from scratch, so the entity ends up with exactly
				// the string entries in m_mapXData. Any other extended data already on the entity
				// is erased.
				vdFig.XProperties.EraseAll();
				foreach (string str in data.m_mapXData.Keys)
				{
					string item = data.m_mapXData[str];
					vdFig.XProperties.AddXProperty(str, VDrawI5.VdConstXPropType.XD_STRING, item);
				}
				data.m_nID = CVDF_DraweAdapt.GetIDFromObject(vdFig);
				flag = true;
			}
			return flag;
		}

		/// <summary>
		/// Mirror of the private UpDataEntity. It fills the shared part of a freshly created figure
		/// and records the entity's ID.
		/// </summary>
		private static bool ReadEntity(ref VDF_FigBase data, VDrawI5.vdFigure vdFig)
		{
			bool flag;
			if ((data == null ? true : vdFig == null))
			{
				flag = false;
			}
			else
			{
				data.m_strToolTip = vdFig.ToolTip;
				data.m_PenStyle = (VdConstPen)vdFig.PenStyle;
				data.m_dPenWidth = vdFig.PenWidth;
				data.m_LineWeight = (VdConstLineWeight)vdFig.LineWeight;
				data.m_LineTypeScale = vdFig.LineTypeScale;
				data.m_strLayerName = vdFig.LayerName;
				data.m_strLable = vdFig.Label;
				data.m_HighLight = (VdConstHighLight)vdFig.HighLight;
				data.m_bDelete = vdFig.Deleted;
				CVDFDataTool.ObjectToPoint(vdFig.ExtrusionVector, ref data.m_ExtrusionVector);
				CVDF_DraweAdapt.GetFromVDColor(vdFig.PenColor, ref data.m_Color);
				// Only string-typed extended properties are read back, matching what UpDataEntity
				// writes. If a name appears twice, the later value replaces the earlier one.
				data.m_mapXData.Clear();
				// XProperties is walked as a cursor: Start gives the first entry, and each Next
				// read advances until it returns null.
				for (VDrawI5.vdXProperty start = vdFig.XProperties.Start; start != null; start = vdFig.XProperties.Next)
				{
					if (start.Type == VDrawI5.VdConstXPropType.XD_STRING)
					{
						if (!data.m_mapXData.ContainsKey(start.Name))
						{
							data.m_mapXData.Add(start.Name, (string)start.Value);
						}
						else
						{
							data.m_mapXData[start.Name] = (string)start.Value;
						}
					}
				}
				data.m_nID = CVDF_DraweAdapt.GetIDFromObject(vdFig);
				flag = true;
			}
			return flag;
		}

		/// <summary>
		/// The endpoints go into AddLine. The follow-up UpDataLine call with bCallByDraw true
		/// therefore skips them and sets only the common properties.
		/// </summary>
		private static int DrawLine(VDF_FigLine data, ref VDrawI5.vdEntities Entities, CVDFUtil pUtil)
		{
			int num;
			if ((data == null ? false : Entities != null))
			{
				VDrawI5.vdLine line = Entities.AddLine(CVDFDataTool.PointToObject(data.m_PointI), CVDFDataTool.PointToObject(data.m_PointJ));
				if (line != null)
				{
					VDrawI5.vdFigure vdFigure = line as VDrawI5.vdFigure;
					CVDF_DraweAdapt.UpDataLine(data, ref vdFigure, pUtil, true);
					// The ID comes from data.m_nID, which UpDataEntity set inside UpDataLine.
					num = data.m_nID;
				}
				else
				{
					num = 0;
				}
			}
			else
			{
				num = 0;
			}
			return num;
		}

		/// <summary>
		/// Returns false when the entity is not a line. On the update path both endpoints are
		/// rewritten before the common properties.
		/// </summary>
		private static bool UpDataLine(VDF_FigLine data, ref VDrawI5.vdFigure vdData, CVDFUtil pUtil, bool bCallByDraw)
		{
			bool flag;
			if (!(vdData is VDrawI5.vdLine))
			{
				flag = false;
			}
			else
			{
				if (!bCallByDraw)
				{
					(vdData as VDrawI5.vdLine).StartPoint = CVDFDataTool.PointToObject(data.m_PointI);
					(vdData as VDrawI5.vdLine).EndPoint = CVDFDataTool.PointToObject(data.m_PointJ);
				}
				flag = CVDF_DraweAdapt.UpDataEntity(data, ref vdData, pUtil);
			}
			return flag;
		}

		/// <summary>
		/// The figure is created before the null check, so the out value is never null, even when
		/// reading fails.
		/// </summary>
		private static bool ReadLine(VDrawI5.vdFigure vdFig, out VDF_FigBase fig)
		{
			bool flag;
			fig = new VDF_FigLine();
			if (vdFig == null)
			{
				flag = false;
			}
			else if (!CVDF_DraweAdapt.ReadEntity(ref fig, vdFig))
			{
				flag = false;
			}
			else
			{
				VDF_FigLine vDFFigLine = fig as VDF_FigLine;
				VDrawI5.vdLine vdLine = vdFig as VDrawI5.vdLine;
				CVDFDataTool.ObjectToPoint(vdLine.StartPoint, ref vDFFigLine.m_PointI);
				CVDFDataTool.ObjectToPoint(vdLine.EndPoint, ref vDFFigLine.m_PointJ);
				flag = true;
			}
			return flag;
		}

		/// <summary>
		/// Unlike the other Draw helpers, this one reads the ID from the entity itself. The ID is
		/// therefore returned even if UpDataPolyLine stops at AddHatch before UpDataEntity sets
		/// m_nID.
		/// </summary>
		private static int DrawPolyLine(VDF_FigPolyLine data, ref VDrawI5.vdEntities Entities, CVDFUtil pUtil)
		{
			int num;
			if ((data == null ? false : Entities != null))
			{
				object item = CVDFDataTool.PointsToObject(data.m_arrPoint);
				VDrawI5.vdPolyline polyline = Entities.AddPolyLine(item);
				VDrawI5.vdFigure vdFigure = polyline as VDrawI5.vdFigure;
				CVDF_DraweAdapt.UpDataPolyLine(data, ref vdFigure, pUtil, true);
				num = CVDF_DraweAdapt.GetIDFromObject(vdFigure);
			}
			else
			{
				num = 0;
			}
			return num;
		}

		/// <summary>
		/// On the update path every vertex is removed, working from the highest index down so that
		/// each removal leaves the lower indices in place. All points are then appended in one
		/// call.
		/// </summary>
		private static bool UpDataPolyLine(VDF_FigPolyLine data, ref VDrawI5.vdFigure baseData, CVDFUtil pUtil, bool bCallByDraw)
		{
			bool flag;
			if (!(baseData is VDrawI5.vdPolyline))
			{
				flag = false;
			}
			else
			{
				VDrawI5.vdPolyline vdPolyline = baseData as VDrawI5.vdPolyline;
				if (!bCallByDraw)
				{
					for (int i = vdPolyline.GetNumVerticies(); i >= 0; i--)
					{
						vdPolyline.RemoveVertex(i);
					}
					object mArrPoint = CVDFDataTool.PointsToObject(data.m_arrPoint);
					vdPolyline.AppendVertex(mArrPoint);
				}
				// Bulges are set only where both lists have an entry. With 5 points and 3 bulges,
				// vertices 0 to 2 get bulges and vertices 3 and 4 are not touched.
				int count = Math.Min(data.m_arrPoint.Count, data.m_arrBulge.Count);
				for (int start = 0; start < count; start++)
				{
					vdPolyline.SetBulge(start, data.m_arrBulge[start]);
				}
				vdPolyline.SPlineFlag = (VDrawI5.VdConstSplineFlag)data.m_Type;
				vdPolyline.flag = (!data.m_bClose ? VDrawI5.VdConstPlineFlag.PlFlagOPEN : VDrawI5.VdConstPlineFlag.PlFlagCLOSE);
				vdPolyline.FillMode = (VDrawI5.VdConstFill)data.m_Hatch.m_FillMode;
				// Here the hatch is applied before the common properties. If AddHatch fails,
				// UpDataEntity is skipped and the method returns false.
				if (CVDF_DraweAdapt.AddHatch(ref baseData, data.m_Hatch, pUtil))
				{
					flag = CVDF_DraweAdapt.UpDataEntity(data, ref baseData, pUtil);
				}
				else
				{
					flag = false;
				}
			}
			return flag;
		}

		/// <summary>
		/// Each vertex adds one point and one bulge, so m_arrPoint and m_arrBulge come out the same
		/// length. The result is ReadHatch's, which always returns true.
		/// </summary>
		private static bool ReadPolyLine(VDrawI5.vdFigure vdFig, out VDF_FigBase fig)
		{
			bool flag;
			fig = new VDF_FigPolyLine();
			if (vdFig == null)
			{
				flag = false;
			}
			else if (!CVDF_DraweAdapt.ReadEntity(ref fig, vdFig))
			{
				flag = false;
			}
			else
			{
				VDF_FigPolyLine vDFFigPolyLine = fig as VDF_FigPolyLine;
				VDrawI5.vdPolyline vdPolyline = vdFig as VDrawI5.vdPolyline;
				for (int i = 0; i < vdPolyline.GetNumVerticies(); i++)
				{
					CVDFPoint cVDFPoint = new CVDFPoint();
					CVDFDataTool.ObjectToPoint(vdPolyline.GetVertexAt(i), ref cVDFPoint);
					double bulge = vdPolyline.GetBulge(i);
					vDFFigPolyLine.m_arrPoint.Add(cVDFPoint);
					vDFFigPolyLine.m_arrBulge.Add(bulge);
				}
				vDFFigPolyLine.m_bClose = vdPolyline.flag == VDrawI5.VdConstPlineFlag.PlFlagCLOSE;
				vDFFigPolyLine.m_Type = (VdConstSplineFlag)vdPolyline.SPlineFlag;
				flag = CVDF_DraweAdapt.ReadHatch(vdFig, ref vDFFigPolyLine.m_Hatch);
			}
			return flag;
		}

		/// <summary>
		/// The center and radius are passed to AddCircle. Fill mode and hatch are applied later in
		/// UpDataCircle, even on the draw path.
		/// </summary>
		private static int DrawCircle(VDF_FigCircle data, ref VDrawI5.vdEntities Entities, CVDFUtil pUtil)
		{
			int num;
			if ((data == null ? false : Entities != null))
			{
				VDrawI5.vdCircle vdCircle = Entities.AddCircle(CVDFDataTool.PointToObject(data.m_ptCent), data.m_dRadius);
				if (vdCircle != null)
				{
					VDrawI5.vdFigure vdFigure = vdCircle as VDrawI5.vdFigure;
					CVDF_DraweAdapt.UpDataCircle(data, ref vdFigure, pUtil, true);
					num = data.m_nID;
				}
				else
				{
					num = 0;
				}
			}
			else
			{
				num = 0;
			}
			return num;
		}

		/// <summary>
		/// Unlike the polyline, the common properties are written first and the hatch after. A
		/// false result can therefore still mean UpDataEntity has already changed the entity.
		/// </summary>
		private static bool UpDataCircle(VDF_FigCircle data, ref VDrawI5.vdFigure baseData, CVDFUtil pUtil, bool bCallByDraw)
		{
			bool flag;
			if (!(baseData is VDrawI5.vdCircle))
			{
				flag = false;
			}
			else
			{
				VDrawI5.vdCircle vdCircle = baseData as VDrawI5.vdCircle;
				if (!bCallByDraw)
				{
					vdCircle.CenterPoint = CVDFDataTool.PointToObject(data.m_ptCent);
					vdCircle.Radius = data.m_dRadius;
				}
				if (CVDF_DraweAdapt.UpDataEntity(data, ref baseData, pUtil))
				{
					vdCircle.FillMode = (VDrawI5.VdConstFill)data.m_Hatch.m_FillMode;
					flag = CVDF_DraweAdapt.AddHatch(ref baseData, data.m_Hatch, pUtil);
				}
				else
				{
					flag = false;
				}
			}
			return flag;
		}

		private static bool ReadCircle(VDrawI5.vdFigure vdFig, out VDF_FigBase fig)
		{
			bool flag;
			fig = new VDF_FigCircle();
			if (vdFig == null)
			{
				flag = false;
			}
			else if (!CVDF_DraweAdapt.ReadEntity(ref fig, vdFig))
			{
				flag = false;
			}
			else
			{
				VDF_FigCircle vDFFigCircle = fig as VDF_FigCircle;
				VDrawI5.vdCircle vdCircle = vdFig as VDrawI5.vdCircle;
				CVDFDataTool.ObjectToPoint(vdCircle.CenterPoint, ref vDFFigCircle.m_ptCent);
				vDFFigCircle.m_dRadius = vdCircle.Radius;
				flag = CVDF_DraweAdapt.ReadHatch(vdFig, ref vDFFigCircle.m_Hatch);
			}
			return flag;
		}

		/// <summary>
		/// The library call takes start and end angles, while the figure stores start and sweep.
		/// With start 30 and sweep 90, the end passed is 120.
		/// </summary>
		private static int DrawArc(VDF_FigArc data, ref VDrawI5.vdEntities Entities, CVDFUtil pUtil)
		{
			int num;
			if ((data == null ? false : Entities != null))
			{
				VDrawI5.vdArc vdArc = Entities.AddArc(CVDFDataTool.PointToObject(data.m_ptCent), data.m_dRadius, data.m_startAngle, data.m_startAngle + data.m_SweepAngle);
				if (vdArc != null)
				{
					VDrawI5.vdFigure vdFigure = vdArc as VDrawI5.vdFigure;
					CVDF_DraweAdapt.UpDataArc(data, ref vdFigure, pUtil, true);
					num = data.m_nID;
				}
				else
				{
					num = 0;
				}
			}
			else
			{
				num = 0;
			}
			return num;
		}

		/// <summary>
		/// Arc angles are converted the same way as in DrawArc: the end angle is the start angle
		/// plus the sweep.
		/// </summary>
		private static bool UpDataArc(VDF_FigArc data, ref VDrawI5.vdFigure baseData, CVDFUtil pUtil, bool bCallByDraw)
		{
			bool flag;
			if (!(baseData is VDrawI5.vdArc))
			{
				flag = false;
			}
			else
			{
				VDrawI5.vdArc vdArc = baseData as VDrawI5.vdArc;
				if (!bCallByDraw)
				{
					vdArc.CenterPoint = CVDFDataTool.PointToObject(data.m_ptCent);
					vdArc.Radius = data.m_dRadius;
					vdArc.StartAngle = data.m_startAngle;
					vdArc.EndAngle = data.m_startAngle + data.m_SweepAngle;
				}
				if (CVDF_DraweAdapt.UpDataEntity(data, ref baseData, pUtil))
				{
					vdArc.FillMode = (VDrawI5.VdConstFill)data.m_Hatch.m_FillMode;
					flag = CVDF_DraweAdapt.AddHatch(ref baseData, data.m_Hatch, pUtil);
				}
				else
				{
					flag = false;
				}
			}
			return flag;
		}

		private static bool ReadArc(VDrawI5.vdFigure vdFig, out VDF_FigBase fig)
		{
			bool flag;
			fig = new VDF_FigArc();
			if (vdFig == null)
			{
				flag = false;
			}
			else if (!CVDF_DraweAdapt.ReadEntity(ref fig, vdFig))
			{
				flag = false;
			}
			else
			{
				VDF_FigArc vDFFigArc = fig as VDF_FigArc;
				VDrawI5.vdArc vdArc = vdFig as VDrawI5.vdArc;
				CVDFDataTool.ObjectToPoint(vdArc.CenterPoint, ref vDFFigArc.m_ptCent);
				vDFFigArc.m_dRadius = vdArc.Radius;
				vDFFigArc.m_startAngle = vdArc.StartAngle;
				// The sweep is recovered as end minus start, so stored angles of 30 and 120 give a
				// sweep of 90.
				vDFFigArc.m_SweepAngle = vdArc.EndAngle - vdArc.StartAngle;
				flag = CVDF_DraweAdapt.ReadHatch(vdFig, ref vDFFigArc.m_Hatch);
			}
			return flag;
		}

		/// <summary>
		/// AddEllipse takes only the center and the two axis lengths. The figure's length becomes
		/// the major axis and its width the minor axis.
		/// </summary>
		private static int DrawEllipse(VDF_FigEllipse data, ref VDrawI5.vdEntities Entities, CVDFUtil pUtil)
		{
			int num;
			if ((data == null ? false : Entities != null))
			{
				VDrawI5.vdEllipse ellipse = Entities.AddEllipse(CVDFDataTool.PointToObject(data.m_ptCent), data.m_dLength, data.m_dWidth);
				if (ellipse != null)
				{
					VDrawI5.vdFigure vdFigure = ellipse as VDrawI5.vdFigure;
					CVDF_DraweAdapt.UpDataEllipse(data, ref vdFigure, pUtil, true);
					num = data.m_nID;
				}
				else
				{
					num = 0;
				}
			}
			else
			{
				num = 0;
			}
			return num;
		}

		private static bool UpDataEllipse(VDF_FigEllipse data, ref VDrawI5.vdFigure baseData, CVDFUtil pUtil, bool bCallByDraw)
		{
			bool flag;
			if (!(baseData is VDrawI5.vdEllipse))
			{
				flag = false;
			}
			else
			{
				VDrawI5.vdEllipse vdEllipse = baseData as VDrawI5.vdEllipse;
				if (!bCallByDraw)
				{
					vdEllipse.CenterPoint = CVDFDataTool.PointToObject(data.m_ptCent);
					vdEllipse.MajorLength = data.m_dLength;
					vdEllipse.MinorLength = data.m_dWidth;
				}
				// The start angle, end angle and major-axis angle are written on both paths,
				// because the add call does not take them.
				vdEllipse.StartAngle = data.m_dAngleS;
				vdEllipse.EndAngle = data.m_dAngleE;
				vdEllipse.MajorAngle = data.m_dRotate;
				if (CVDF_DraweAdapt.UpDataEntity(data, ref baseData, pUtil))
				{
					vdEllipse.FillMode = (VDrawI5.VdConstFill)data.m_Hatch.m_FillMode;
					flag = CVDF_DraweAdapt.AddHatch(ref baseData, data.m_Hatch, pUtil);
				}
				else
				{
					flag = false;
				}
			}
			return flag;
		}

		private static bool ReadEllipse(VDrawI5.vdFigure vdFig, out VDF_FigBase fig)
		{
			bool flag;
			fig = new VDF_FigEllipse();
			if (vdFig == null)
			{
				flag = false;
			}
			else if (!CVDF_DraweAdapt.ReadEntity(ref fig, vdFig))
			{
				flag = false;
			}
			else
			{
				VDF_FigEllipse vDFFigEllipse = fig as VDF_FigEllipse;
				VDrawI5.vdEllipse vdEllipse = vdFig as VDrawI5.vdEllipse;
				CVDFDataTool.ObjectToPoint(vdEllipse.CenterPoint, ref vDFFigEllipse.m_ptCent);
				vDFFigEllipse.m_dLength = vdEllipse.MajorLength;
				vDFFigEllipse.m_dWidth = vdEllipse.MinorLength;
				vDFFigEllipse.m_dRotate = vdEllipse.MajorAngle;
				vDFFigEllipse.m_dAngleS = vdEllipse.StartAngle;
				vDFFigEllipse.m_dAngleE = vdEllipse.EndAngle;
				flag = CVDF_DraweAdapt.ReadHatch(vdFig, ref vDFFigEllipse.m_Hatch);
			}
			return flag;
		}

		/// <summary>
		/// AddRect takes the width, then m_dLength as the height. Rotation and hatch follow in
		/// UpDataRect.
		/// </summary>
		private static int DrawRect(VDF_FigRect data, ref VDrawI5.vdEntities Entities, CVDFUtil pUtil)
		{
			int num;
			if ((data == null ? false : Entities != null))
			{
				VDrawI5.vdRect vdRect = Entities.AddRect(CVDFDataTool.PointToObject(data.m_InSertPt), data.m_dWidth, data.m_dLength);
				if (vdRect != null)
				{
					VDrawI5.vdFigure vdFigure = vdRect as VDrawI5.vdFigure;
					CVDF_DraweAdapt.UpDataRect(data, ref vdFigure, pUtil, true);
					num = data.m_nID;
				}
				else
				{
					num = 0;
				}
			}
			else
			{
				num = 0;
			}
			return num;
		}

		private static bool UpDataRect(VDF_FigRect data, ref VDrawI5.vdFigure baseData, CVDFUtil pUtil, bool bCallByDraw)
		{
			bool flag;
			if (!(baseData is VDrawI5.vdRect))
			{
				flag = false;
			}
			else
			{
				VDrawI5.vdRect vdRect = baseData as VDrawI5.vdRect;
				if (!bCallByDraw)
				{
					vdRect.InsertionPoint = CVDFDataTool.PointToObject(data.m_InSertPt);
					vdRect.Width = data.m_dWidth;
					vdRect.Height = data.m_dLength;
				}
				// Rotation is not part of AddRect, so it is set on both the draw and update paths.
				vdRect.Rotation = data.m_dRotate;
				if (CVDF_DraweAdapt.UpDataEntity(data, ref baseData, pUtil))
				{
					vdRect.FillMode = (VDrawI5.VdConstFill)data.m_Hatch.m_FillMode;
					flag = CVDF_DraweAdapt.AddHatch(ref baseData, data.m_Hatch, pUtil);
				}
				else
				{
					flag = false;
				}
			}
			return flag;
		}

		private static bool ReadRect(VDrawI5.vdFigure vdFig, out VDF_FigBase fig)
		{
			bool flag;
			fig = new VDF_FigRect();
			if (vdFig == null)
			{
				flag = false;
			}
			else if (!CVDF_DraweAdapt.ReadEntity(ref fig, vdFig))
			{
				flag = false;
			}
			else
			{
				VDF_FigRect vDFFigRect = fig as VDF_FigRect;
				VDrawI5.vdRect vdRect = vdFig as VDrawI5.vdRect;
				CVDFDataTool.ObjectToPoint(vdRect.InsertionPoint, ref vDFFigRect.m_InSertPt);
				vDFFigRect.m_dWidth = vdRect.Width;
				// The entity's Height maps back to m_dLength, matching how DrawRect and UpDataRect
				// write it.
				vDFFigRect.m_dLength = vdRect.Height;
				vDFFigRect.m_dRotate = vdRect.Rotation;
				flag = CVDF_DraweAdapt.ReadHatch(vdFig, ref vDFFigRect.m_Hatch);
			}
			return flag;
		}

		/// <summary>
		/// Used when the document has no pattern of this name. The pattern is taken from the
		/// application's hatch manager and copied into a new document pattern of the same name.
		/// Returns null if the manager does not know the name or the document refuses to add it.
		/// </summary>
		private static VDrawI5.vdHatchPattern GetUserHatchPatten(string strName, CVDFUtil pUtil, VDrawI5.vdDocument pDoc)
		{
			VDrawI5.vdHatchPattern vdHatchPattern = null;
			VDF_FigHatchPatten vDFFigHatchPatten;
			if (pUtil.HatchMgr().GetPatten(strName, out vDFFigHatchPatten))
			{
				VDrawI5.vdHatchPattern vdHatchPattern1 = pDoc.HatchPatterns.Add(strName);
				if (vdHatchPattern1 != null)
				{
					// Existing line definitions are cleared, so the document pattern holds exactly
					// the manager's lines: angle, base point, offset and dash list for each.
					vdHatchPattern1.RemoveAllLines();
					int count = vDFFigHatchPatten.m_HatchLine.Count;
					for (int i = 0; i < count; i++)
					{
						VDF_FigHatchLine hatchLine = vDFFigHatchPatten.m_HatchLine[i];
						vdHatchPattern1.AddLineDefinition(hatchLine.m_dAngle, hatchLine.m_BasePt.Pos_X, hatchLine.m_BasePt.Pos_Y, hatchLine.m_OfftPt.Pos_X, hatchLine.m_OfftPt.Pos_Y, hatchLine.m_lstDosh.ToArray());
					}
					vdHatchPattern = vdHatchPattern1;
				}
			}
			return vdHatchPattern;
		}

		/// <summary>
		/// The entity's wrapper must support hatching, otherwise the result is false.
		/// VdFillModeNone removes the hatch properties entirely. Any other mode reuses the existing
		/// properties, or creates new ones, before filling them in.
		/// </summary>
		private static bool AddHatch(ref VDrawI5.vdFigure vdData, VDF_FigHatch HatchData, CVDFUtil pUtil)
		{
			bool flag;
			MiviTro.Professional.vdObjects.IvdHatchFigure hatchFigure = vdData.WrapperObject;
			if (hatchFigure == null)
			{
				flag = false;
			}
			else if (HatchData.m_FillMode == VdConstFill.VdFillModeNone)
			{
				hatchFigure.HatchProperties = null;
				flag = true;
			}
			else
			{
				MiviTro.Professional.vdObjects.vdHatchProperties hatchProperties = hatchFigure.HatchProperties;
				if (hatchProperties == null)
				{
					hatchProperties = new MiviTro.Professional.vdObjects.vdHatchProperties();
				}
				// The properties object is attached to the figure before its fields are set, so
				// the writes below go to the attached instance.
				hatchFigure.HatchProperties = hatchProperties;
				hatchProperties.DrawBoundary = HatchData.m_bDrawBound;
				hatchProperties.FillMode = HatchData.m_FillMode;
				hatchProperties.gradientAngle = HatchData.m_dGradienAngle;
				hatchProperties.gradientTypeProp = HatchData.m_GradienType;
				hatchProperties.HatchAngle = HatchData.m_dHatchAngle;
				hatchProperties.HatchScale = HatchData.m_dHatchScale;
				hatchProperties.Solid2dTransparency = (byte)HatchData.m_Soild2dTransparence;
				// A null figure color converts to null here, which clears that hatch color instead
				// of keeping the old one.
				hatchProperties.FillBkColor = CVDF_DraweAdapt.Convert2VDColor(HatchData.m_BackColor);
				hatchProperties.FillColor = CVDF_DraweAdapt.Convert2VDColor(HatchData.m_FillColor);
				hatchProperties.gradientColor2 = CVDF_DraweAdapt.Convert2VDColor(HatchData.m_FillColor2);
				VDrawI5.vdDocument doc = pUtil.PVDFCtrl().ActiveDocument;
				VDrawI5.vdHatchPattern vdHatchPattern = null;
				// The pattern is found by name in the document first, then through
				// GetUserHatchPatten. If the name is empty or unknown, the hatch pattern is
				// cleared.
				if (HatchData.m_strHatchPatten.Length > 0)
				{
					vdHatchPattern = doc.HatchPatterns.FindName(HatchData.m_strHatchPatten);
					if (vdHatchPattern == null)
					{
						vdHatchPattern = CVDF_DraweAdapt.GetUserHatchPatten(HatchData.m_strHatchPatten, pUtil, doc);
					}
				}
				hatchProperties.HatchPattern = (vdHatchPattern == null ? null : vdHatchPattern.WrapperObject);
				VDrawI5.vdImageDef vdImageDef = null;
				// The image and block are looked up only in the document. An empty or unknown name
				// sets the property to null.
				if (HatchData.m_strHatchImage.Length > 0)
				{
					vdImageDef = doc.Images.FindName(HatchData.m_strHatchImage);
				}
				hatchProperties.HatchImage = (vdImageDef == null ? null : vdImageDef.WrapperObject);
				VDrawI5.vdBlock vdBlock = null;
				if (HatchData.m_strHatchBlock.Length > 0)
				{
					vdBlock = doc.Blocks.FindName(HatchData.m_strHatchBlock);
				}
				hatchProperties.HatchBlock = (vdBlock == null ? null : (MiviTro.Professional.vdPrimaries.vdBlock)vdBlock.WrapperObject);
				hatchProperties.FillMode = HatchData.m_FillMode;
				flag = true;
			}
			return flag;
		}

		/// <summary>
		/// Resets the hatch data first, so an entity with no hatch properties yields the defaults
		/// from Initial. The pattern, block and image names are overwritten only when the entity
		/// has them. Always returns true.
		/// </summary>
		private static bool ReadHatch(VDrawI5.vdFigure vdData, ref VDF_FigHatch HatchData)
		{
			HatchData.Initial();
			MiviTro.Professional.vdObjects.IvdHatchFigure hatchFigure = vdData.WrapperObject;
			if (hatchFigure != null)
			{
				MiviTro.Professional.vdObjects.vdHatchProperties vdHatchProperty = hatchFigure.HatchProperties;
				if (vdHatchProperty != null)
				{
					HatchData.m_bDrawBound = vdHatchProperty.DrawBoundary;
					HatchData.m_FillMode = vdHatchProperty.FillMode;
					HatchData.m_dGradienAngle = vdHatchProperty.gradientAngle;
					HatchData.m_GradienType = vdHatchProperty.gradientTypeProp;
					HatchData.m_dHatchAngle = vdHatchProperty.HatchAngle;
					HatchData.m_dHatchScale = vdHatchProperty.HatchScale;
					HatchData.m_Soild2dTransparence = vdHatchProperty.Solid2dTransparency;
					CVDF_DraweAdapt.GetFromVDColor((MiviTro.Professional.vdObjects.IvdColor)vdHatchProperty.FillBkColor, ref HatchData.m_BackColor);
					CVDF_DraweAdapt.GetFromVDColor((MiviTro.Professional.vdObjects.IvdColor)vdHatchProperty.FillColor, ref HatchData.m_FillColor);
					CVDF_DraweAdapt.GetFromVDColor((MiviTro.Professional.vdObjects.IvdColor)vdHatchProperty.gradientColor2, ref HatchData.m_FillColor2);
					if (vdHatchProperty.HatchPattern != null)
					{
						HatchData.m_strHatchPatten = vdHatchProperty.HatchPattern.Name;
					}
					if (vdHatchProperty.HatchBlock != null)
					{
						HatchData.m_strHatchBlock = vdHatchProperty.HatchBlock.Name;
					}
					if (vdHatchProperty.HatchImage != null)
					{
						HatchData.m_strHatchImage = vdHatchProperty.HatchImage.Name;
					}
				}
			}
			return true;
		}

		/// <summary>
		/// The text string, insertion point and height go into AddText. Style, justification,
		/// rotation and width factor are applied in UpDataText on both paths.
		/// </summary>
		private static int DrawText(VDF_FigText data, ref VDrawI5.vdEntities Entities, CVDFUtil pUtil)
		{
			int num;
			if ((data == null ? false : Entities != null))
			{
				VDrawI5.vdText vdText = Entities.AddText(data.m_strText, CVDFDataTool.PointToObject(data.m_Point), data.m_dHeight);
				if (vdText != null)
				{
					VDrawI5.vdFigure vdFigure = vdText as VDrawI5.vdFigure;
					CVDF_DraweAdapt.UpDataText(data, ref vdFigure, pUtil, true);
					num = data.m_nID;
				}
				else
				{
					num = 0;
				}
			}
			else
			{
				num = 0;
			}
			return num;
		}

		private static bool UpDataText(VDF_FigText data, ref VDrawI5.vdFigure baseData, CVDFUtil pUtil, bool bCallByDraw)
		{
			bool flag;
			if (!(baseData is VDrawI5.vdText))
			{
				flag = false;
			}
			else
			{
				VDrawI5.vdText vdText = baseData as VDrawI5.vdText;
				if (!bCallByDraw)
				{
					vdText.InsertionPoint = CVDFDataTool.PointToObject(data.m_Point);
					vdText.Height = data.m_dHeight;
					vdText.TextString = data.m_strText;
				}
				// The text style is changed only when the named style exists in the document.
				// Otherwise the entity keeps its style.
				if (((VDrawI5.vdDocument)pUtil.PVDFCtrl().ActiveDocument).TextStyles.FindName(data.m_strStyle) != null)
				{
					vdText.StyleName = data.m_strStyle;
				}
				vdText.HorJustify = (VDrawI5.VdConstHorJust)data.m_HJust;
				vdText.VerJustify = (VDrawI5.VdConstVerJust)data.m_VJust;
				vdText.Rotation = data.m_dRotAngle;
				vdText.WidthFactor = data.m_dWidthFactor;
				flag = CVDF_DraweAdapt.UpDataEntity(data, ref baseData, pUtil);
			}
			return flag;
		}

		/// <summary>
		/// Reads every text field directly from the COM text entity. The justification values are
		/// cast across to the application's enums.
		/// </summary>
		private static bool ReadText(VDrawI5.vdFigure vdFig, out VDF_FigBase fig)
		{
			bool flag;
			fig = new VDF_FigText();
			if (vdFig == null)
			{
				flag = false;
			}
			else if (!CVDF_DraweAdapt.ReadEntity(ref fig, vdFig))
			{
				flag = false;
			}
			else
			{
				VDF_FigText vDFFigText = fig as VDF_FigText;
				VDrawI5.vdText vdText = vdFig as VDrawI5.vdText;
				CVDFDataTool.ObjectToPoint(vdText.InsertionPoint, ref vDFFigText.m_Point);
				vDFFigText.m_strStyle = vdText.StyleName;
				vDFFigText.m_strText = vdText.TextString;
				vDFFigText.m_dHeight = vdText.Height;
				vDFFigText.m_dRotAngle = vdText.Rotation;
				vDFFigText.m_dWidthFactor = vdText.WidthFactor;
				vDFFigText.m_VJust = (VdConstVerJust)vdText.VerJustify;
				vDFFigText.m_HJust = (VdConstHorJust)vdText.HorJustify;
				flag = true;
			}
			return flag;
		}

		/// <summary>
		/// Builds a managed attribute definition and adds it to the wrapper of the entity
		/// collection before updating it. The update then finds this entity through the document by
		/// handle to apply the common properties.
		/// </summary>
		private static int DrawAttiDef(VDF_FigAttriDef data, ref VDrawI5.vdEntities Entities, CVDFUtil pUtil)
		{
			int num;
			if ((data == null ? false : Entities != null))
			{
				MiviTro.Professional.vdFigures.vdAttribDef attribDef = new MiviTro.Professional.vdFigures.vdAttribDef();
				MiviTro.Professional.vdCollections.IvdEntities entities = Entities.WrapperObject;
				entities.AddItem(attribDef);
				if (CVDF_DraweAdapt.UpDataAttiDef(data, ref attribDef, pUtil, true))
				{
					// The ID comes from data.m_nID, which is set only when UpDataAttiDef reaches
					// UpDataEntity.
					num = data.m_nID;
				}
				else
				{
					num = 0;
				}
			}
			else
			{
				num = 0;
			}
			return num;
		}

		/// <summary>
		/// Writes the text fields through the managed object on both paths. An empty style or layer
		/// name falls back to the document's active one. The same entity is then fetched as a COM
		/// figure by its handle, so the common properties go through UpDataEntity.
		/// </summary>
		private static bool UpDataAttiDef(VDF_FigAttriDef data, ref MiviTro.Professional.vdFigures.vdAttribDef vdDef, CVDFUtil pUtil, bool bCallByDraw)
		{
			bool flag;
			VDrawI5.vdDocument doc = (VDrawI5.vdDocument)pUtil.PVDFCtrl().ActiveDocument;
			MiviTro.Professional.vdFigures.vdText vdText = vdDef;
			vdText.InsertionPoint = new MiviTro.Geometry.gPoint(data.m_Point.Pos_X, data.m_Point.Pos_Y, data.m_Point.Pos_Z);
			vdText.TextString = data.m_strText;
			vdText.Rotation = data.m_dRotAngle;
			vdText.Height = data.m_dHeight;
			vdText.HorJustify = data.m_HJust;
			vdText.VerJustify = data.m_VJust;
			string item = data.m_strStyle;
			if (item.Length < 1)
			{
				item = doc.ActiveTextStyle;
			}
			// An unknown style name gives a null lookup result, so the textstyle null test keeps
			// the current style.
			var vdStyle = doc.TextStyles.FindName(item);
			MiviTro.Professional.vdPrimaries.vdTextstyle textstyle = (vdStyle == null ? null : vdStyle.WrapperObject);
			if (textstyle != null)
			{
				vdText.Style = textstyle;
			}
			string mStrLayerName = data.m_strLayerName;
			// A layer is set even when the figure names none: the active layer is used instead. A
			// name that does not exist leaves the layer unchanged.
			if (mStrLayerName.Length < 1)
			{
				mStrLayerName = doc.ActiveLayer;
			}
			VDrawI5.vdLayer vdLayer = doc.Layers.FindName(mStrLayerName);
			if (vdLayer != null)
			{
				MiviTro.Professional.vdPrimaries.vdLayer layer = vdLayer.WrapperObject;
				vdText.Layer = layer;
			}
			// The managed handle is turned back into a string and resolved in the COM document. If
			// the entity cannot be found that way, or is marked deleted, the common properties are
			// skipped and the result is false.
			VDrawI5.vdFigure fromHandle = CVDF_DraweAdapt.GetFromHandle(vdText.Handle.ToStringValue(), pUtil.PVDFCtrl().ActiveDocument);
			if (fromHandle != null)
			{
				flag = CVDF_DraweAdapt.UpDataEntity(data, ref fromHandle, pUtil);
			}
			else
			{
				flag = false;
			}
			return flag;
		}

		/// <summary>
		/// Text fields are read through the managed IvdText view of the attribute definition. A
		/// missing wrapper gives false after the common fields have been filled.
		/// </summary>
		private static bool ReadAttriDef(VDrawI5.vdFigure vdFig, out VDF_FigBase fig)
		{
			bool flag;
			fig = new VDF_FigAttriDef();
			if (vdFig == null)
			{
				flag = false;
			}
			else if (!CVDF_DraweAdapt.ReadEntity(ref fig, vdFig))
			{
				flag = false;
			}
			else
			{
				VDF_FigAttriDef vDFFigAttriDef = fig as VDF_FigAttriDef;
				MiviTro.Professional.vdFigures.IvdAttribDef attribDef = vdFig.WrapperObject;
				if (attribDef == null)
				{
					flag = false;
				}
				else
				{
					MiviTro.Professional.vdFigures.IvdText vdText = (MiviTro.Professional.vdFigures.IvdText)attribDef;
					vDFFigAttriDef.m_dHeight = vdText.Height;
					vDFFigAttriDef.m_dRotAngle = vdText.Rotation;
					vDFFigAttriDef.m_HJust = vdText.HorJustify;
					vDFFigAttriDef.m_VJust = vdText.VerJustify;
					vDFFigAttriDef.m_strText = vdText.TextString;
					MiviTro.Geometry.gPoint insertionPoint = vdText.InsertionPoint;
					vDFFigAttriDef.m_Point.Pos_X = insertionPoint.x;
					vDFFigAttriDef.m_Point.Pos_Y = insertionPoint.y;
					vDFFigAttriDef.m_Point.Pos_Z = insertionPoint.z;
					vDFFigAttriDef.m_strStyle = vdText.Style.Name;
					flag = true;
				}
			}
			return flag;
		}

		/// <summary>
		/// Same construction as DrawAttiDef, but for a managed multi-line text entity. It is added
		/// to the collection first so that UpDataMText's handle lookup can resolve it.
		/// </summary>
		private static int DrawMText(VDF_FigMText data, ref VDrawI5.vdEntities Entities, CVDFUtil pUtil)
		{
			int num;
			if ((data == null ? false : Entities != null))
			{
				MiviTro.Professional.vdFigures.vdMText mText = new MiviTro.Professional.vdFigures.vdMText();
				MiviTro.Professional.vdCollections.IvdEntities entities = Entities.WrapperObject;
				entities.AddItem(mText);
				if (CVDF_DraweAdapt.UpDataMText(data, ref mText, pUtil, true))
				{
					num = data.m_nID;
				}
				else
				{
					num = 0;
				}
			}
			else
			{
				num = 0;
			}
			return num;
		}

		/// <summary>
		/// Sets the insertion point, text, box width, line spacing, rotation, height and
		/// justification on both paths. Style and layer fall back to the document's active ones
		/// when the names are empty. The common properties follow through the handle lookup, as in
		/// UpDataAttiDef.
		/// </summary>
		private static bool UpDataMText(VDF_FigMText data, ref MiviTro.Professional.vdFigures.vdMText vdMText, CVDFUtil pUtil, bool bCallByDraw)
		{
			bool flag;
			VDrawI5.vdDocument doc = (VDrawI5.vdDocument)pUtil.PVDFCtrl().ActiveDocument;
			vdMText.InsertionPoint = new MiviTro.Geometry.gPoint(data.m_Point.Pos_X, data.m_Point.Pos_Y, data.m_Point.Pos_Z);
			vdMText.TextString = data.m_strText;
			vdMText.BoxWidth = data.m_dBoxWidth;
			vdMText.LineSpacingFactor = data.m_dLineSpaceFactor;
			vdMText.Rotation = data.m_dRotAngle;
			vdMText.Height = data.m_dHeight;
			vdMText.HorJustify = data.m_HJust;
			vdMText.VerJustify = data.m_VJust;
			string item = data.m_strStyle;
			if (item.Length < 1)
			{
				item = doc.ActiveTextStyle;
			}
			// An unknown style name keeps the current style, as in UpDataAttiDef.
			var vdStyle = doc.TextStyles.FindName(item);
			MiviTro.Professional.vdPrimaries.vdTextstyle textstyle = (vdStyle == null ? null : vdStyle.WrapperObject);
			if (textstyle != null)
			{
				vdMText.Style = textstyle;
			}
			string mStrLayerName = data.m_strLayerName;
			if (mStrLayerName.Length < 1)
			{
				mStrLayerName = doc.ActiveLayer;
			}
			VDrawI5.vdLayer vdLayer = doc.Layers.FindName(mStrLayerName);
			if (vdLayer != null)
			{
				MiviTro.Professional.vdPrimaries.vdLayer layer = vdLayer.WrapperObject;
				vdMText.Layer = layer;
			}
			VDrawI5.vdFigure fromHandle = CVDF_DraweAdapt.GetFromHandle(vdMText.Handle.ToStringValue(), pUtil.PVDFCtrl().ActiveDocument);
			if (fromHandle != null)
			{
				flag = CVDF_DraweAdapt.UpDataEntity(data, ref fromHandle, pUtil);
			}
			else
			{
				flag = false;
			}
			return flag;
		}

		/// <summary>
		/// Reads the multi-line text fields through its managed wrapper. A null wrapper gives false
		/// after ReadEntity has already filled the common fields.
		/// </summary>
		private static bool ReadMText(VDrawI5.vdFigure vdFig, out VDF_FigBase fig)
		{
			bool flag;
			fig = new VDF_FigMText();
			if (vdFig == null)
			{
				flag = false;
			}
			else if (!CVDF_DraweAdapt.ReadEntity(ref fig, vdFig))
			{
				flag = false;
			}
			else
			{
				VDF_FigMText vDFFigBase = fig as VDF_FigMText;
				MiviTro.Professional.vdFigures.IvdMText vdMText = vdFig.WrapperObject;
				if (vdMText == null)
				{
					flag = false;
				}
				else
				{
					vDFFigBase.m_dBoxWidth = vdMText.BoxWidth;
					vDFFigBase.m_dHeight = vdMText.Height;
					vDFFigBase.m_dRotAngle = vdMText.Rotation;
					vDFFigBase.m_HJust = vdMText.HorJustify;
					vDFFigBase.m_VJust = vdMText.VerJustify;
					vDFFigBase.m_strText = vdMText.TextString;
					// LineSpacingFactor is read into m_dLineSpaceFactor, the field UpDataMText
					// writes it from.
					vDFFigBase.m_dLineSpaceFactor = vdMText.LineSpacingFactor;
					MiviTro.Geometry.gPoint insertionPoint = vdMText.InsertionPoint;
					vDFFigBase.m_Point.Pos_X = insertionPoint.x;
					vDFFigBase.m_Point.Pos_Y = insertionPoint.y;
					vDFFigBase.m_Point.Pos_Z = insertionPoint.z;
					vDFFigBase.m_strStyle = vdMText.Style.Name;
					flag = true;
				}
			}
			return flag;
		}

		/// <summary>
		/// An insert is created only when a block name is given and that block exists in the
		/// document. Otherwise nothing is added and the result is 0.
		/// </summary>
		private static int DrawInsert(VDF_FigInsert data, ref VDrawI5.vdEntities Entities, CVDFUtil pUtil)
		{
			int num;
			if ((data == null ? true : Entities == null))
			{
				num = 0;
			}
			else
			{
				object obj1 = CVDFDataTool.PointToObject(data.m_InSertPt);
				VDrawI5.vdInsert vdInsert = null;
				if ((data.m_strBlockName.Length <= 0 ? false : ((VDrawI5.vdDocument)pUtil.PVDFCtrl().ActiveDocument).Blocks.FindName(data.m_strBlockName) != null))
				{
					// The insertion point, X and Y scales and rotation are passed here. The Z
					// scale and attributes are applied afterwards in UpDataInsert.
					vdInsert = Entities.InsertBlock(obj1, data.m_strBlockName, data.m_dScaleX, data.m_dScaleY, data.m_dRotate);
				}
				if (vdInsert != null)
				{
					VDrawI5.vdFigure vdFigure = vdInsert as VDrawI5.vdFigure;
					CVDF_DraweAdapt.UpDataInsert(data, ref vdFigure, pUtil, true);
					num = data.m_nID;
				}
				else
				{
					num = 0;
				}
			}
			return num;
		}

		/// <summary>
		/// On the update path the block name, insertion point, rotation and X and Y scales are
		/// rewritten. The Z scale and attributes are written on both paths.
		/// </summary>
		private static bool UpDataInsert(VDF_FigInsert data, ref VDrawI5.vdFigure baseData, CVDFUtil pUtil, bool bCallByDraw)
		{
			bool flag;
			if (!(baseData is VDrawI5.vdInsert))
			{
				flag = false;
			}
			else
			{
				VDrawI5.vdInsert vdInsert = baseData as VDrawI5.vdInsert;
				if (!bCallByDraw)
				{
					vdInsert.BlockName = data.m_strBlockName;
					vdInsert.InsertionPoint = CVDFDataTool.PointToObject(data.m_InSertPt);
					vdInsert.Rotation = data.m_dRotate;
					vdInsert.Xscale = data.m_dScaleX;
					vdInsert.Yscale = data.m_dScaleY;
				}
				vdInsert.Zscale = data.m_dScaleZ;
				MiviTro.Professional.vdFigures.IvdInsert insert = vdInsert.WrapperObject;
				// Existing attributes are removed first. Each tag and value pair from m_Attib is
				// then passed to SetAttribValue in list order.
				insert.Attributes.RemoveAll();
				for (int i = 0; i < data.m_Attib.Count; i++)
				{
					vdInsert.SetAttribValue(data.m_Attib[i].m_strTag, data.m_Attib[i].m_strVal);
				}
				flag = CVDF_DraweAdapt.UpDataEntity(data, ref baseData, pUtil);
			}
			return flag;
		}

		/// <summary>
		/// Attributes are read by index. Each tag is read first and then used to look up its value.
		/// </summary>
		private static bool ReadInsert(VDrawI5.vdFigure vdFig, out VDF_FigBase fig)
		{
			bool flag;
			fig = new VDF_FigInsert();
			if (vdFig == null)
			{
				flag = false;
			}
			else if (!CVDF_DraweAdapt.ReadEntity(ref fig, vdFig))
			{
				flag = false;
			}
			else
			{
				VDF_FigInsert vDFFigInsert = fig as VDF_FigInsert;
				VDrawI5.vdInsert vdInsert = vdFig as VDrawI5.vdInsert;
				CVDFDataTool.ObjectToPoint(vdInsert.InsertionPoint, ref vDFFigInsert.m_InSertPt);
				vDFFigInsert.m_strBlockName = vdInsert.BlockName;
				vDFFigInsert.m_dScaleX = vdInsert.Xscale;
				vDFFigInsert.m_dScaleY = vdInsert.Yscale;
				vDFFigInsert.m_dScaleZ = vdInsert.Zscale;
				vDFFigInsert.m_dRotate = vdInsert.Rotation;
				for (int i = 0; i < vdInsert.GetNumOfAttributes(); i++)
				{
					VDF_FigAttribut attribut = new VDF_FigAttribut();
					attribut.m_strTag = vdInsert.GetAttribTagItem((short)i);
					attribut.m_strVal = vdInsert.GetAttribValue(attribut.m_strTag);
					vDFFigInsert.m_Attib.Add(attribut);
				}
				flag = true;
			}
			return flag;
		}

		/// <summary>
		/// The add call depends on the dimension type. Aligned uses points 1 and 2 plus the line
		/// position. Angular uses points 1, 2 and 4 plus the line position. Diameter and radial use
		/// points 1 and 2. Rotated also takes m_dRotation. Any other type returns 0 without adding
		/// anything.
		/// </summary>
		private static int DrawDim(VDF_FigDim data, ref VDrawI5.vdEntities Entitys, CVDFUtil pUtil)
		{
			int num;
			if ((data == null ? false : Entitys != null))
			{
				VDrawI5.vdDimension vdDimension = null;
				bool bKnownType = true;
				if (data.m_nType == VDF_DIMTYPE.DIM_ALIGNED)
				{
					vdDimension = Entitys.AddDimAligned(CVDFDataTool.PointToObject(data.m_DefPoint1), CVDFDataTool.PointToObject(data.m_DefPoint2), CVDFDataTool.PointToObject(data.m_LinePosition));
				}
				else if (data.m_nType == VDF_DIMTYPE.DIM_Angular)
				{
					vdDimension = Entitys.AddDimAngular(CVDFDataTool.PointToObject(data.m_DefPoint1), CVDFDataTool.PointToObject(data.m_DefPoint2), CVDFDataTool.PointToObject(data.m_DefPoint4), CVDFDataTool.PointToObject(data.m_LinePosition));
				}
				else if (data.m_nType == VDF_DIMTYPE.DIM_DiaMeter)
				{
					vdDimension = Entitys.AddDimDiameter(CVDFDataTool.PointToObject(data.m_DefPoint1), CVDFDataTool.PointToObject(data.m_DefPoint2));
				}
				else if (data.m_nType == VDF_DIMTYPE.DIM_Radial)
				{
					vdDimension = Entitys.AddDimRadial(CVDFDataTool.PointToObject(data.m_DefPoint1), CVDFDataTool.PointToObject(data.m_DefPoint2));
				}
				else if (data.m_nType == VDF_DIMTYPE.DIM_Rotated)
				{
					vdDimension = Entitys.AddDimRotated(CVDFDataTool.PointToObject(data.m_DefPoint1), CVDFDataTool.PointToObject(data.m_DefPoint2), CVDFDataTool.PointToObject(data.m_LinePosition), data.m_dRotation);
				}
				else
				{
					bKnownType = false;
				}
				if (bKnownType)
				{
					VDrawI5.vdFigure vdFigure = vdDimension as VDrawI5.vdFigure;
					CVDF_DraweAdapt.UpDataDim(data, ref vdFigure, pUtil, true);
					num = data.m_nID;
				}
				else
				{
					num = 0;
				}
			}
			else
			{
				num = 0;
			}
			return num;
		}

		/// <summary>
		/// The rotation and text position are written on both paths, since not every add call takes
		/// them. Definition points are rewritten only on the update path.
		/// </summary>
		private static bool UpDataDim(VDF_FigDim data, ref VDrawI5.vdFigure baseData, CVDFUtil pUtil, bool bCallByDraw)
		{
			bool flag;
			if (!(baseData is VDrawI5.vdDimension))
			{
				flag = false;
			}
			else
			{
				VDrawI5.vdDimension vdDimension = baseData as VDrawI5.vdDimension;
				if (!bCallByDraw)
				{
					vdDimension.DefPoint1 = CVDFDataTool.PointToObject(data.m_DefPoint1);
					vdDimension.DefPoint2 = CVDFDataTool.PointToObject(data.m_DefPoint2);
					vdDimension.DefPoint3 = CVDFDataTool.PointToObject(data.m_DefPoint3);
					vdDimension.DefPoint4 = CVDFDataTool.PointToObject(data.m_DefPoint4);
					vdDimension.LinePosition = CVDFDataTool.PointToObject(data.m_LinePosition);
				}
				vdDimension.Rotation = data.m_dRotation;
				vdDimension.TextPosition = CVDFDataTool.PointToObject(data.m_TextPosition);
				// An empty m_strDimText leaves the entity's current dimension text in place,
				// rather than clearing it.
				if (data.m_strDimText.Length > 0)
				{
					vdDimension.dimText = data.m_strDimText;
				}
				// The dimension style is applied only when a name is given and the style exists in
				// the document.
				if ((data.m_strDimStyle.Length <= 0 ? false : ((VDrawI5.vdDocument)pUtil.PVDFCtrl().ActiveDocument).DimStyles.FindName(data.m_strDimStyle) != null))
				{
					vdDimension.StyleName = data.m_strDimStyle;
				}
				flag = CVDF_DraweAdapt.UpDataEntity(data, ref baseData, pUtil);
			}
			return flag;
		}

		private static bool ReadDim(VDrawI5.vdFigure vdFig, out VDF_FigBase fig)
		{
			bool flag;
			fig = new VDF_FigDim();
			if (vdFig == null)
			{
				flag = false;
			}
			else if (!CVDF_DraweAdapt.ReadEntity(ref fig, vdFig))
			{
				flag = false;
			}
			else
			{
				VDF_FigDim vDFFigDim = fig as VDF_FigDim;
				VDrawI5.vdDimension vdDimension = vdFig as VDrawI5.vdDimension;
				CVDFDataTool.ObjectToPoint(vdDimension.DefPoint1, ref vDFFigDim.m_DefPoint1);
				CVDFDataTool.ObjectToPoint(vdDimension.DefPoint2, ref vDFFigDim.m_DefPoint2);
				CVDFDataTool.ObjectToPoint(vdDimension.DefPoint3, ref vDFFigDim.m_DefPoint3);
				CVDFDataTool.ObjectToPoint(vdDimension.DefPoint4, ref vDFFigDim.m_DefPoint4);
				CVDFDataTool.ObjectToPoint(vdDimension.TextPosition, ref vDFFigDim.m_TextPosition);
				CVDFDataTool.ObjectToPoint(vdDimension.LinePosition, ref vDFFigDim.m_LinePosition);
				vDFFigDim.m_dRotation = vdDimension.Rotation;
				vDFFigDim.m_strDimStyle = vdDimension.StyleName;
				vDFFigDim.m_strDimText = vdDimension.dimText;
				// The library's dimension type is cast numerically to VDF_DIMTYPE, the value
				// DrawDim branches on.
				vDFFigDim.m_nType = (VDF_DIMTYPE)vdDimension.dimType;
				flag = true;
			}
			return flag;
		}
	}
}
