/*
 * Maps a figure-type enum value to a freshly constructed figure-data object. Parameterless factory
 * methods cover the block, dimension style, group, set, hatch, hatch line, hatch pattern, layer
 * style and text style objects that the enum does not include. CreatFig tests the type against a
 * chain of comparisons and returns at the first match. Nothing is cached or shared, so every call
 * yields a separate instance that the caller owns, and one stateless instance can serve any number
 * of calls in any order.
 */
using System.Windows.Forms;
using MiviTro.Geometry;
using MiviTro.Professional.vdFigures;
using MiviTro.Professional.VectorObjects;
using MiviTro.Professional.vdObjects;
using MiviTro.Professional.vdPrimaries;
using MiviTro.Professional.vdCollections;
using MiviTro.Professional.ActionUtilities;
using MiviTro.Professional.ActionUtilities.ManagementUtilities;
using MiviTro.Professional.Dialogs;
using MiviTro.Professional.Utilities;
using MiviTro.Serialize;
using MiviTro.FileIO;
using MiviTro.Professional.Constants;
using MiviTro.Professional.Control;
using MiviTro.Geometry.gHatch;
using MiviTro.Generics;
using MiviTro.Professional.vdBuilders;
using MiviTro.Professional.ModelReferenceCheckers;
using MiviTro.Professional.vdBlockControlEditor;
using MiviTro.Render;



namespace vDrawUICtrl
{
    /// <summary>
    /// 图形数据创建类
    /// </summary>
    public class CFigdataCreater
    {
        /// <summary>
        /// 按图形类型创建图形数据
        /// </summary>
        /// <param name="type"></param>
        /// <returns></returns>
        public VDF_FigBase CreatFig(VDF_FigType type)
        {
            // The chain tests 13 enum values, one per branch. Each test is an equality check on a
            // distinct value, so branch order does not change the result, and a new figure kind
            // without its own branch here falls through to the final else.
            if (type == VDF_FigType.FIG_NULL)
            {
                // FIG_NULL still returns a base object rather than null.
                return new VDF_FigBase();
            }
            else if (type == VDF_FigType.FIG_ARC)
            {
                return new VDF_FigArc();
            }
            else if (type == VDF_FigType.FIG_CICLE)
            {
                // The enum spellings and class names differ (FIG_CICLE gives VDF_FigCircle,
                // FIG_ELLIPS gives VDF_FigEllipse, FIG_POLY gives VDF_FigPolyLine), so go by this
                // table and not by name.
                return new VDF_FigCircle();
            }
            else if (type == VDF_FigType.FIG_DIM)
            {
                return new VDF_FigDim();
            }
            else if (type == VDF_FigType.FIG_ELLIPS)
            {
                return new VDF_FigEllipse();
            }
            else if (type == VDF_FigType.FIG_INSERT)
            {
                return new VDF_FigInsert();
            }
            else if (type == VDF_FigType.FIG_LINE)
            {
                return new VDF_FigLine();
            }
            else if (type == VDF_FigType.FIG_MTEXT)
            {
                return new VDF_FigMText();
            }
            else if (type == VDF_FigType.FIG_POINT)
            {
                return new VDF_FigPoint();
            }
            else if (type == VDF_FigType.FIG_POLY)
            {
                return new VDF_FigPolyLine();
            }
            else if (type == VDF_FigType.FIG_RECT)
            {
                return new VDF_FigRect();
            }
            else if (type == VDF_FigType.FIG_TEXT)
            {
                return new VDF_FigText();
            }
            else if (type == VDF_FigType.FIG_ATTRIDEF)
            {
                return new VDF_FigAttriDef();
            }
            else
            {
                // Any value with no branch, such as an integer cast to the enum, yields null, so a
                // CreatFig result needs a null check before use.
                return null;
            }
        }

        /// <summary>
        /// 创建块图形
        /// </summary>
        /// <returns></returns>
        public VDF_FigBlock CreatBlock()
        {
            // Like the methods below, this returns a new instance on each call; these types lie
            // outside VDF_FigType and are never produced by CreatFig.
            return new VDF_FigBlock();
        }

        /// <summary>
        /// 创建标注样式图形
        /// </summary>
        /// <returns></returns>
        public VDF_FigDimStyle CreatDimStyle()
        {
            return new VDF_FigDimStyle();
        }

        /// <summary>
        /// 创建图形组
        /// </summary>
        /// <returns></returns>
        public VDF_FigGroup CreatGroup()
        {
            return new VDF_FigGroup();
        }

        /// <summary>
        /// 创建图形集
        /// </summary>
        /// <returns></returns>
        public VDF_FigSet CreatSet()
        {
            return new VDF_FigSet();
        }

        /// <summary>
        /// 创建图案填充图形
        /// </summary>
        /// <returns></returns>
        public VDF_FigHatch CreatHatch()
        {
            return new VDF_FigHatch();
        }

        /// <summary>
        /// 创建图案线
        /// </summary>
        /// <returns></returns>
        public VDF_FigHatchLine CreatHatchLine()
        {
            return new VDF_FigHatchLine();
        }

        /// <summary>
        /// 创建图案模板
        /// </summary>
        /// <returns></returns>
        public VDF_FigHatchPatten CreatHatchPatten()
        {
            return new VDF_FigHatchPatten();
        }

        /// <summary>
        /// 创建图层样式
        /// </summary>
        /// <returns></returns>
        public VDF_FigLayerStyle CreatLayerStyle()
        {
            return new VDF_FigLayerStyle();
        }

        /// <summary>
        /// 创建文字样式
        /// </summary>
        /// <returns></returns>
        public VDF_FigTextStyle CreatTextStyle()
        {
            return new VDF_FigTextStyle();
        }
    }

}
