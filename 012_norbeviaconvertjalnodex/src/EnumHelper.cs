/*
 * Translates between structural-design enums and display strings kept in private static arrays, in
 * three forms. Enum to text uses the enum's underlying integer as an array position. Text to enum
 * looks the text up with StringParserBase.FinderTitleFor and casts the returned position back.
 * Whole arrays go to StringParserBase.Convert2StringList to fill drop-down lists. Every array
 * therefore has to stay in the same order as its enum, or values display and parse as the wrong
 * entry. Lookups catch all exceptions, giving "" for text and a fixed default for enums; concrete
 * grades have no array and are computed as C15 to C75 in steps of 5.
 */
using System;
using System.Collections.Generic;
using BELSAZO.Common.Util;

namespace norbevia.convert.jalnodex
{
    /// <summary>
    /// Has no instance state and every member is static, so callers such as
    /// PDMSGlobalData.Str_ElecLevelType go through the type name.
    /// </summary>
    public class EnumHelper
    {
        #region 公有静态函数
        /// <summary>
        /// 获得地面粗糙度的描述文字
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetGroudTypeDes(PDMSGround_Wind eType)
        {
            // Anything thrown inside, in practice an index outside the four entries of
            // s_ArrGroudType, is caught below, so the caller receives "" instead of an exception.
            try
            {
                // The underlying value is the array position: 0 gives "A" and 2 gives "C" with the
                // current order A, B, C, D.
                int index = (int)eType;
                return s_ArrGroudType[index];
            }
            catch
            {
                // Negative values and values of 4 or more raise IndexOutOfRangeException on the
                // array access and end up here.
                return "";
            }
        }

        /// <summary>
        /// 获得结构材料类型的描述文字
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetStructMatTypeDes(PDMSStructMatType eType)
        {
            try
            {
                // Positions 0 to 2 hold 钢材, 有填充墙钢结构 and 钢筋混凝土; an underlying value of 3 or more
                // indexes past the end and yields "".
                int index = (int)eType;
                return s_ArrStructMatType[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 获得下拉列表使用的地面粗糙度的文字
        /// </summary>
        /// <returns></returns>
        public static int GetGroudTypeDes(out List<string> StrDesArray)
        {
            // Overload of the enum-to-text getter of the same name, chosen by the out argument; it
            // hands the roughness table to Convert2StringList and returns that call's int
            // unchanged.
            return StringParserBase.Convert2StringList(s_ArrGroudType, out StrDesArray);
        }

        /// <summary>
        /// 获得下拉列表使用的结构材料类型的文字
        /// </summary>
        /// <returns></returns>
        public static int GetStructMatTypeDes(out List<string> StrDesArray)
        {
            // Same pattern as the roughness list, over the three material names.
            return StringParserBase.Convert2StringList(s_ArrStructMatType, out StrDesArray);
        }

        /// <summary>
        /// 根据字符串返回地面类型
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSGround_Wind GetGroudTypeEnum(string strText)
        {
            // Whatever the search throws is caught below and mapped to the same default as a
            // search that finds nothing.
            try
            {
                // The return is treated as a position in s_ArrGroudType, with any negative number
                // meaning no match.
                int index = StringParserBase.FinderTitleFor(strText, s_ArrGroudType);
                if (index < 0)
                {
                    // Unmatched text becomes eGround_A, which is not the eGround_B that the
                    // PDMSWindData constructor starts with.
                    return PDMSGround_Wind.eGround_A;
                }
                else
                {
                    // Casting an int to an enum does not check membership, so this only gives the
                    // right value while the array and the enum share one order.
                    return (PDMSGround_Wind)index;
                }
            }
            catch
            {
                return PDMSGround_Wind.eGround_A;
            }
        }

        /// <summary>
        /// 根据字符串返回结构材料类型
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSStructMatType GetStructMatTypeEnum(string strText)
        {
            try
            {
                // Same lookup-and-cast as the roughness parser, against the three material names.
                int index = StringParserBase.FinderTitleFor(strText, s_ArrStructMatType);
                if (index < 0)
                {
                    // Fallback is eMatType_Steel, while the PDMSWindData constructor uses
                    // eMatType_Steel_Conc.
                    return PDMSStructMatType.eMatType_Steel;
                }
                else
                {
                    return (PDMSStructMatType)index;
                }
            }
            catch
            {
                return PDMSStructMatType.eMatType_Steel;
            }
        }

        /// <summary>
        /// 获得结构体系类型的描述文字
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetStructTypeDes(PDMSStructType eType)
        {
            try
            {
                // Eight entries, 框架 at 0 to 部分框肢剪力墙结构 at 7, so underlying values 0 to 7 are the
                // ones with text.
                int index = (int)eType;
                return s_arrStructType[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 获得结构安全等级的描述文字
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetSaftyGradeDes(PDMSSaftyGrade eType)
        {
            try
            {
                // Three grades: underlying value 0 gives 一级 and 1 gives 二级; 3 or more falls to the
                // catch.
                int index = (int)eType;
                return s_arrSaftyGrade[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 获得电场级别的描述文字
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetElecLevelDes(PDMSELCLevelType eType)
        {
            try
            {
                // Three power-plant size bands; a value outside 0 to 2 returns "".
                int index = (int)eType;
                return s_arrElecLevelType[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 获得地震计算类型的描述文字
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetEarthCalTypeDes(PDMSEarthCalType eType)
        {
            try
            {
                // Value 0 is the no-seismic-action entry, 1 horizontal only, 2 horizontal plus
                // vertical, matching how PDMSGlobalData.IsCalEarthH and IsCalEarthV read the enum
                // names.
                int index = (int)eType;
                return s_arrEarthCalType[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 获得钢材强度的描述文字
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetSteelGradeDes(PDMSSteelGrade eType)
        {
            try
            {
                // Q235 sits at position 0 and Q420 at 3; the list getter below exposes the same
                // four strings.
                int index = (int)eType;
                return s_arrSteelGrade[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 获得混凝土强度等级数值
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static int GetConcGrade(PDMSConcGrade eType)
        {
            //获得混凝土
            int iConcLevel = (int)eType;
            // Linear map with no lookup table and no range check: value 0 gives 15, value 3 gives
            // 3*5+15 = 30, value 12 gives 75.
            iConcLevel = iConcLevel * 5 + 15;

            return iConcLevel;
        }

        /// <summary>
        /// 获得混凝土强度的描述信息
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetConcGradeDes(PDMSConcGrade eType)
        {
            // Going through GetConcGrade keeps text and number in step: value 3 gives 30 and then
            // "C30".
            int iConcLevel = GetConcGrade(eType);
            return string.Format("C{0}", iConcLevel);
        }

        /// <summary>
        /// 获得下拉列表使用的结构体系类型
        /// </summary>
        /// <returns></returns>
        public static int GetStructTypeDes(out List<string> StrDesArray)
        {
            // List form of the eight structure-system names, with the same positions that
            // GetStruTypeEnum casts back.
            return StringParserBase.Convert2StringList(s_arrStructType, out StrDesArray);
        }

        /// <summary>
        /// 获得下拉列表使用的结构安全等级
        /// </summary>
        /// <returns></returns>
        public static int GetSaftyGradeDes(out List<string> StrDesArray)
        {
            // List form of the three safety grades.
            return StringParserBase.Convert2StringList(s_arrSaftyGrade, out StrDesArray);
        }

        /// <summary>
        /// 获得下拉列表使用的地震计算类型的描述文字
        /// </summary>
        /// <returns></returns>
        public static int GetEarthCalTypeDes(out List<string> StrDesArray)
        {
            // List form of the three seismic-calculation modes.
            return StringParserBase.Convert2StringList(s_arrEarthCalType, out StrDesArray);
        }

        /// <summary>
        /// 获得下拉列表使用的混凝土强度的描述
        /// </summary>
        /// <returns></returns>
        public static int GetConcGradeDes(out List<string> StrDesArray)
        {
            // Concrete grades have no backing array, so this overload builds its own list, and a
            // new list is allocated on each call.
            StrDesArray = new List<string>();
            // Thirteen entries: i = 0 gives C15 and i = 12 gives 12*5+15 = C75, the same strings
            // GetConcGradeDes produces for underlying values 0 to 12.
            for (int i = 0; i < 13; i++)
            {
                StrDesArray.Add(string.Format("C{0}", i * 5 + 15));
            }
            // Returns the entry count, always 13.
            return StrDesArray.Count;
        }

        /// <summary>
        /// 获得下拉列表使用的钢材强度的描述
        /// </summary>
        /// <returns></returns>
        public static int GetSteelGradeDes(out List<string> StrDesArray)
        {
            // 钢材强度的描述为 "Q235","Q345","Q390","Q420"

            return StringParserBase.Convert2StringList(s_arrSteelGrade, out StrDesArray);
        }

        /// <summary>
        /// 偏心构件建立刚性约束/偏心构件Offset 的下拉列表使用值定义
        /// </summary>
        public static readonly string[] s_sectOffsetType = new string[] { "对偏心构件建立刚性连接", "对偏心构件Offset处理" };

        /// <summary>
        /// 获得偏心构件建立刚性约束/偏心构件Offset 的描述信息
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetSectOffsetTypeDes(PDMSSectOffsetType eType)
        {
            // s_sectOffsetType is the one public table here; position 0 is the rigid-link text and
            // position 1 the Offset text.
            try
            {
                int index = (int)eType;
                return s_sectOffsetType[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 获得结构体系类型
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSStructType GetStruTypeEnum(string strText)
        {
            try
            {
                int index = StringParserBase.FinderTitleFor(strText, s_arrStructType);
                if (index < 0)
                {
                    return PDMSStructType.eStruct_Frame;
                }
                else
                {
                    return (PDMSStructType)index;
                }
            }
            catch
            {
                return PDMSStructType.eStruct_Frame;
            }
        }


        /// <summary>
        /// 获得结构安全等级类型
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSSaftyGrade GetSaftyGradeEnum(string strText)
        {
            try
            {
                int index = StringParserBase.FinderTitleFor(strText, s_arrSaftyGrade);
                if (index < 0)
                {
                    return PDMSSaftyGrade.eSaftyGrad_1;
                }
                else
                {
                    return (PDMSSaftyGrade)index;
                }
            }
            catch
            {
                return PDMSSaftyGrade.eSaftyGrad_1;
            }
        }

        /// <summary>
        /// 获得地震计算类型
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSEarthCalType GetEarthCalTypeEnum(string strText)
        {
            try
            {
                int index = StringParserBase.FinderTitleFor(strText, s_arrEarthCalType);
                if (index < 0)
                {
                    return PDMSEarthCalType.eEarth_NotCal;
                }
                else
                {
                    return (PDMSEarthCalType)index;
                }
            }
            catch
            {
                return PDMSEarthCalType.eEarth_NotCal;
            }
        }

        /// <summary>
        /// 根据混凝土强度的描述信息（C15，C20，。。。）获得强度类型
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSConcGrade GetConcGradeEnum(string strText)
        {
            try
            {
                // Removes every uppercase C, not just a leading one, so "C30" and "30" both become
                // "30"; a lowercase "c30" keeps its letter and fails to parse.
                string temp = strText.Replace("C", "");
                // Clears spaces left around the digits, for example "C 35" becomes " 35" and then
                // "35".
                temp = temp.Trim();

                int preInt = 0;
                // Text that is not an integer after stripping returns C30, the same grade the
                // PDMSGlobalData constructor sets.
                if (!int.TryParse(temp, out preInt))
                {
                    return PDMSConcGrade.C30;
                }

                // Inverse of GetConcGrade: "C40" gives (40-15)/5 = 5; integer division truncates,
                // so "C42" gives 27/5 = 5 as well.
                return (PDMSConcGrade)((preInt - 15) / 5);
            }
            catch
            {
                // A null strText throws on the Replace call and is caught here, also returning
                // C30.
                return PDMSConcGrade.C30;
            }
        }

        /// <summary>
        /// 获得钢材强度Q235、Q345、Q390、Q420
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSSteelGrade GetSteelGradeEnum(string strText)
        {
            try
            {
                // Matched against "Q235", "Q345", "Q390", "Q420" in that order.
                int index = StringParserBase.FinderTitleFor(strText, s_arrSteelGrade);
                if (index < 0)
                {
                    // Q235 is both the no-match fallback here and the PDMSGlobalData constructor
                    // default.
                    return PDMSSteelGrade.Q235;
                }
                else
                {
                    return (PDMSSteelGrade)index;
                }
            }
            catch
            {
                return PDMSSteelGrade.Q235;
            }
        }

        /// <summary>
        /// 获得偏心构件建立刚性约束/偏心构件Offset类型
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSSectOffsetType GetSectOffsetTypeEnum(string strText)
        {
            // a) 对偏心构件建立刚性连接
            // b) 对偏心构件Offset处理
            try
            {
                // Searches the public s_sectOffsetType table, so position 0 maps to the rigid-link
                // member and 1 to the Offset member only while the enum keeps that order.
                int index = StringParserBase.FinderTitleFor(strText, s_sectOffsetType);
                if (index < 0)
                {
                    // Unmatched text becomes OFFSET, while the PDMSGlobalData constructor starts
                    // with RIGIDLINK.
                    return PDMSSectOffsetType.OFFSET;
                }
                else
                {
                    return (PDMSSectOffsetType)index;
                }
            }
            catch
            {
                return PDMSSectOffsetType.OFFSET;
            }
        }


        /// <summary>
        /// 获得电场的级别
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSELCLevelType GetElecLevelEnum(string strText)
        {
            try
            {
                // Looks the text up among the three power-plant size bands.
                int index = StringParserBase.FinderTitleFor(strText, s_arrElecLevelType);
                if (index < 0)
                {
                    // The fallback eLevel12To125 equals the PDMSGlobalData constructor default.
                    return PDMSELCLevelType.eLevel12To125;
                }
                else
                {
                    return (PDMSELCLevelType)index;
                }
            }
            catch
            {
                return PDMSELCLevelType.eLevel12To125;
            }
        }

        /// <summary>
        /// 地震响应分析参数/地震动参数/设计地震分组
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetQuakeGroupDes(PDMSEarthquakeGroup eType)
        {
            try
            {
                int index = (int)eType;
                // Texts are "1" to "3" while positions start at 0, so underlying value 0 gives
                // "1".
                return s_ArrQuakeGroup[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 地震响应分析参数/地震动参数/设防烈度
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetQuakeIntensityDes(PDMSEarthquakeintensity eType)
        {
            try
            {
                int index = (int)eType;
                // Six entries pairing intensity and acceleration: value 2 gives "7(0.15g)" and
                // value 4 gives "8(0.30g)".
                return s_ArrQuakeIntensity[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 地震响应分析参数/地震动参数/设防烈度
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetQuakeLieDuDes(PDMSEarthquakeintensity eType)
        {
            try
            {
                int index = (int)eType;
                // Shares PDMSEarthquakeintensity with GetQuakeIntensityDes but reads the
                // acceleration-only table, so value 2 gives "0.15g"; both tables must keep six
                // entries in the same order.
                return s_ArrQuakeLieDu[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        ///获取地震影响
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetEarthquakeEffect(PDMSEarthquakeEffect eType)
        {
            try
            {
                int index = (int)eType;
                // Three entries, FREQUENT, MIDDLE and SCARCE; this getter has no list or parse
                // counterpart here.
                return s_PDMSEarthquakeEffect[index];
            }
            catch
            {
                return "";
            }
        }
        /// <summary>
        /// 地震响应分析参数/地震动参数/场地类别
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetSiteSortDes(PDMSSiteSort eType)
        {
            try
            {
                int index = (int)eType;
                // Five site classes I0, I1, II, III, IV: value 2 gives "II", and 5 or more returns
                // "".
                return s_ArrSiteSort[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 地震响应分析参数/混凝土抗震抗风计算/抗震等级
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetConAseiGradeDes(PDMSConAseiGrade eType)
        {
            try
            {
                int index = (int)eType;
                // Six entries starting with 特一级 at 0 and 9度一级 at 1, so ordinary 一级 is at position
                // 2.
                return s_ArrConAseiGrade[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 地震响应分析参数/钢结构抗震抗风计算/抗震等级
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetSteAseiGradeDes(PDMSSteAseiGrade eType)
        {
            try
            {
                int index = (int)eType;
                // Ordered from 9度 at 0 down to 6度 at 3, so a larger underlying value means a lower
                // intensity.
                return s_ArrSteAseiGrade[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 地震响应分析参数/钢与混凝土抗震抗风计算/抗震等级
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetSrcAseiGradeDes(PDMSSrcAseiGrade eType)
        {
            try
            {
                int index = (int)eType;
                // Its table holds the same four texts as the steel table but is a separate field.
                return s_ArrSrcAseiGrade[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 地震响应分析参数/地震荷载计算/重力荷载换算
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetLoadtomassDes(PDMSLoadtomass eType)
        {
            try
            {
                int index = (int)eType;
                // Fifteen load categories, 结构永久荷载 at 0 through 煤斗荷载 at 14.
                return s_ArrLoadtomass[index];
            }
            catch
            {
                return "";
            }
        }
        /// <summary>
        /// pdms荷载类型
        /// </summary>
        /// <param name="eType"></param>
        /// <returns></returns>
        public static string GetLoadCaseDes(PDMSLoadtomass eType)
        {
            try
            {
                int index = (int)eType;
                // Takes a PDMSLoadtomass and reads s_ArrLoadCase at the same position; both tables
                // have 15 entries, so value 0 (结构永久荷载) gives "DL" and value 14 (煤斗荷载) gives "ML".
                return s_ArrLoadCase[index];
            }
            catch
            {
                return "";
            }
        }

        /// <summary>
        /// 地震响应分析参数/地震动参数/设计地震分组
        /// </summary>
        /// <returns></returns>
        public static int GetQuakeGroupDes(out List<string> StrDesArray)
        {
            // List of the three design earthquake groups, "1" to "3".
            return StringParserBase.Convert2StringList(s_ArrQuakeGroup, out StrDesArray);
        }

        /// <summary>
        /// 地震响应分析参数/地震动参数/设防烈度
        /// </summary>
        /// <returns></returns>
        public static int GetQuakeIntensityDes(out List<string> StrDesArray)
        {
            // List of the six combined intensity texts.
            return StringParserBase.Convert2StringList(s_ArrQuakeIntensity, out StrDesArray);
        }

        /// <summary>
        /// 地震响应分析参数/地震动参数/设防烈度
        /// </summary>
        /// <returns></returns>
        public static int GetQuakeLieDuDes(out List<string> StrDesArray)
        {
            // List of the six acceleration-only texts, parallel to the intensity list.
            return StringParserBase.Convert2StringList(s_ArrQuakeLieDu, out StrDesArray);
        }

        /// <summary>
        /// 地震响应分析参数/地震动参数/场地类别
        /// </summary>
        /// <returns></returns>
        public static int GetSiteSortDes(out List<string> StrDesArray)
        {
            // List of the five site classes.
            return StringParserBase.Convert2StringList(s_ArrSiteSort, out StrDesArray);
        }

        /// <summary>
        /// 地震响应分析参数/混凝土抗震抗风计算/抗震等级
        /// </summary>
        /// <returns></returns>
        public static int GetConAseiGradeDes(out List<string> StrDesArray)
        {
            // List of the six concrete seismic grades.
            return StringParserBase.Convert2StringList(s_ArrConAseiGrade, out StrDesArray);

        }

        /// <summary>
        /// 地震响应分析参数/钢结构抗震抗风计算/抗震等级
        /// </summary>
        /// <returns></returns>
        public static int GetSteAseiGradeDes(out List<string> StrDesArray)
        {
            // List of the four steel seismic grades.
            return StringParserBase.Convert2StringList(s_ArrSteAseiGrade, out StrDesArray);
        }

        /// <summary>
        /// 地震响应分析参数/钢与混凝土抗震抗风计算/抗震等级
        /// </summary>
        /// <returns></returns>
        public static int GetSrcAseiGradeDes(out List<string> StrDesArray)
        {
            // List of the four steel-concrete seismic grades.
            return StringParserBase.Convert2StringList(s_ArrSrcAseiGrade, out StrDesArray);
        }

        /// <summary>
        /// 地震响应分析参数/地震荷载计算/重力荷载换算
        /// </summary>
        /// <returns></returns>
        public static int GetLoadtomassDes(out List<string> StrDesArray)
        {
            // List of the fifteen gravity-load categories; the parallel load-case codes have no
            // list getter.
            return StringParserBase.Convert2StringList(s_ArrLoadtomass, out StrDesArray);
        }

        /// <summary>
        /// 地震响应分析参数/地震动参数/设计地震分组
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSEarthquakeGroup GetQuakeGroupEnum(string strText)
        {
            try
            {
                // A match on "1" returns position 0, the first enum member.
                int index = StringParserBase.FinderTitleFor(strText, s_ArrQuakeGroup);
                if (index < 0)
                {
                    // The fallback eGroup_1 is what a "1" match would give if the enum starts at
                    // 0.
                    return PDMSEarthquakeGroup.eGroup_1;
                }
                return (PDMSEarthquakeGroup)index;
            }
            catch
            {
                return PDMSEarthquakeGroup.eGroup_1;
            }
        }

        /// <summary>
        /// 地震响应分析参数/地震动参数/设防烈度
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSEarthquakeintensity GetQuakeIntensityEnum(string strText)
        {
            try
            {
                // Must be given the combined form such as "7(0.15g)", since this searches
                // s_ArrQuakeIntensity.
                int index = StringParserBase.FinderTitleFor(strText, s_ArrQuakeIntensity);
                if (index < 0)
                {
                    // Unmatched text falls back to eIntensity_1.
                    return PDMSEarthquakeintensity.eIntensity_1;
                }
                return (PDMSEarthquakeintensity)index;
            }
            catch
            {
                return PDMSEarthquakeintensity.eIntensity_1;
            }
        }

        /// <summary>
        /// 地震响应分析参数/地震动参数/设防烈度
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSEarthquakeintensity GetQuakeLieDuEnum(string strText)
        {
            try
            {
                // Searches s_ArrQuakeLieDu, so a hit on "0.15g" at position 2 gives the same enum
                // value that "7(0.15g)" gives through GetQuakeIntensityEnum.
                int index = StringParserBase.FinderTitleFor(strText, s_ArrQuakeLieDu);
                if (index < 0)
                {
                    return PDMSEarthquakeintensity.eIntensity_1;
                }
                return (PDMSEarthquakeintensity)index;
            }
            catch
            {
                return PDMSEarthquakeintensity.eIntensity_1;
            }
        }


        /// <summary>
        /// 地震响应分析参数/地震动参数/场地类别
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSSiteSort GetSiteSortEnum(string strText)
        {
            try
            {
                // Position 0 is "I0", so a match on "II" casts 2.
                int index = StringParserBase.FinderTitleFor(strText, s_ArrSiteSort);
                if (index < 0)
                {
                    // Unmatched text falls back to eSort_1.
                    return PDMSSiteSort.eSort_1;
                }
                return (PDMSSiteSort)index;
            }
            catch
            {
                return PDMSSiteSort.eSort_1;
            }
        }

        /// <summary>
        /// 地震响应分析参数/混凝土抗震抗风计算/抗震等级
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSConAseiGrade GetConAseiGradeEnum(string strText)
        {
            try
            {
                // Looks the text up among the six concrete seismic grades.
                int index = StringParserBase.FinderTitleFor(strText, s_ArrConAseiGrade);
                if (index < 0)
                {
                    // Unmatched text falls back to eConGrade_1.
                    return PDMSConAseiGrade.eConGrade_1;
                }
                return (PDMSConAseiGrade)index;
            }
            catch
            {
                return PDMSConAseiGrade.eConGrade_1;
            }
        }


        /// <summary>
        /// 地震响应分析参数/钢结构抗震抗风计算/抗震等级
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSSteAseiGrade GetSteAseiGradeEnum(string strText)
        {
            try
            {
                // A match on "9度" gives position 0, and "6度" gives 3.
                int index = StringParserBase.FinderTitleFor(strText, s_ArrSteAseiGrade);
                if (index < 0)
                {
                    // The fallback eSteGrade_6 is a member name, not a position in the table.
                    return PDMSSteAseiGrade.eSteGrade_6;
                }
                return (PDMSSteAseiGrade)index;
            }
            catch
            {
                return PDMSSteAseiGrade.eSteGrade_6;
            }
        }

        /// <summary>
        /// 地震响应分析参数/钢与混凝土抗震抗风计算/抗震等级
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSSrcAseiGrade GetSrcAseiGradeEnum(string strText)
        {
            try
            {
                // Same table contents as the steel parser, so equal text gives equal positions in
                // the two enums.
                int index = StringParserBase.FinderTitleFor(strText, s_ArrSrcAseiGrade);
                if (index < 0)
                {
                    // Unmatched text falls back to eSrcGrade_6.
                    return PDMSSrcAseiGrade.eSrcGrade_6;
                }
                return (PDMSSrcAseiGrade)index;
            }
            catch 
            {
                return PDMSSrcAseiGrade.eSrcGrade_6;
            }
        }

        /// <summary>
        /// 地震响应分析参数/地震荷载计算/重力荷载换算
        /// </summary>
        /// <param name="strText"></param>
        /// <returns></returns>
        public static PDMSLoadtomass GetLoadtomassEnum(string strText)
        {
            try
            {
                // The found position also indexes s_ArrLoadCase in GetLoadCaseDes, so a parsed
                // category maps straight to its load-case code.
                int index = StringParserBase.FinderTitleFor(strText, s_ArrLoadtomass);
                if (index < 0)
                {
                    // Unmatched text falls back to eType_1.
                    return PDMSLoadtomass.eType_1;
                }
                return (PDMSLoadtomass)index;
            }
            catch
            {
                return PDMSLoadtomass.eType_1;
            }
        }

        #endregion
        #region 私有静态数据定义

        /// <summary>
        /// 地面类型描述数组
        /// </summary>
        private readonly static string[] s_ArrGroudType = new string[]{ "A", "B", "C", "D"};

        /// <summary>
        /// 结构材料类型描述数组
        /// </summary>
        private readonly static string[] s_ArrStructMatType = new string[] { "钢材", "有填充墙钢结构", "钢筋混凝土" };


        /// <summary>
        /// 定义结构体系类型的描述文字
        /// </summary>
        private readonly static string[] s_arrStructType = new string[]{ "框架", "框剪", "钢结构", "SRC结构", "剪力墙结构", "桶体结构", "短肢剪力墙结构",
            "部分框肢剪力墙结构" };

        /// <summary>
        ///   定义结构安全等级的描述文字
        /// </summary>
        private readonly static string[] s_arrSaftyGrade = new string[] { "一级", "二级", "三级" };

        /// <summary>
        /// 定义地震计算类型的描述文字
        /// </summary>
        private readonly static string[] s_arrEarthCalType = new string[]{ "不计算地震作用", "计算水平地震作用", "计算水平和竖向地震作用" };

        /// <summary>
        /// 钢筋砼钢材强度是Q235、Q345、Q390、Q420
        /// </summary>
        private readonly static string[] s_arrSteelGrade = new string[]{"Q235", "Q345", "Q390", "Q420" };

        /// <summary>
        /// 电场的级别
        /// </summary>
        private readonly static string[] s_arrElecLevelType = new string[]{"≤200MW级", "200MW～300MW级", "600MW～1000MW级"};

        /// <summary>
        /// 地震响应分析参数/地震动参数/设计地震分组
        /// </summary>
        private readonly static string[] s_ArrQuakeGroup = new string[]{ "1", "2", "3" };

        /// <summary>
        /// 地震响应分析参数/地震动参数/设防烈度
        /// </summary>
        private readonly static string[] s_ArrQuakeIntensity = new string[] { "6(0.05g)", "7(0.10g)", "7(0.15g)", "8(0.20g)", "8(0.30g)", "9(0.40g)" };

        /// <summary>
        /// 地震响应分析参数/地震动参数/设防烈度
        /// </summary>
        private readonly static string[] s_ArrQuakeLieDu = new string[] { "0.05g", "0.10g", "0.15g", "0.20g", "0.30g", "0.40g" };

        /// <summary>
        /// 地震响应分析参数/地震动参数/场地类别
        /// </summary>
        private readonly static string[] s_ArrSiteSort = new string[] { "I0", "I1", "II", "III", "IV" };

        /// <summary>
        /// 地震响应分析参数/混凝土抗震抗风计算/抗震等级
        /// </summary>
        private readonly static string[] s_ArrConAseiGrade = new string[] { "特一级", "9度一级", "一级", "二级", "三级", "四级" };

        /// <summary>
        /// 地震响应分析参数/钢结构抗震抗风计算/抗震等级
        /// </summary>
        private readonly static string[] s_ArrSteAseiGrade = new string[] { "9度", "8度", "7度", "6度" };

        /// <summary>
        /// 地震响应分析参数/钢与混凝土抗震抗风计算/抗震等级
        /// </summary>
        private readonly static string[] s_ArrSrcAseiGrade = new string[] { "9度", "8度", "7度", "6度" };

        /// <summary>
        /// 地震响应分析参数/地震荷载计算/重力荷载换算
        /// </summary>
        private readonly static string[] s_ArrLoadtomass = new string[]
            { "结构永久荷载", "设备永久荷载", "设备可变荷载", "管道可变荷载", "汽机房中间层平台可变荷载", 
            "汽机房运转层可变荷载", "除氧间厂用配电装置楼面和通风层、电缆夹层可变荷载", "除氧间除氧器层楼面可变荷载", 
            "除氧间运转层（管道层）、其他管道层楼面可变荷载", "煤仓间皮带层可变荷载", "煤仓间其他各层楼面可变荷载", 
            "汽机房屋面可变荷载", "除氧煤仓间屋面可变荷载", "吊车自重", "煤斗荷载" };
        /// <summary>
        /// PDMS荷载类型
        /// </summary>
        private readonly static string[] s_ArrLoadCase = new string[] 
            { "DL", "ED", "EL", "PL", "FL1", "FL2", "FL3", "FL4", "FL5", "FL6", "FL7", "RL1", "RL2", "CZ", "ML" };
        /// <summary>
        /// 地震作用-
        /// </summary>
        private readonly static string[] s_PDMSEarthquakeEffect = new string[] { "FREQUENT", "MIDDLE", "SCARCE" };
        #endregion
    }
}
