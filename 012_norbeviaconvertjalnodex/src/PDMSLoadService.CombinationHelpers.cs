/*
 * Helper members for PDMSLoadService that build load combinations and track which load cases
 * exist. SetExistCase fills a name-to-type map of the model's cases. AddOneCombData checks each
 * proposed case against that map through ModelHaveCase and builds a readable formula string from
 * the ratios. It stores the combination by index unless an identical formula was stored before.
 * The private constructor creates the combination pool, the formula map and the ratio data, then
 * reads the ratios.
 */
using norbevia.convert.jalnodex.Service;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Norbevia.DataBase.Jalnodex;
using norbevia.convert.jalnodex;
using System.Collections;

namespace norbevia.convert.jalnodex
{
    public partial class PDMSLoadService
    {
        #region Define

        /// <summary>
        /// Returns false when the case array is null, when a required case is missing, or when the
        /// same formula already exists. Otherwise it returns true, including when every case was
        /// skipped and nothing was stored.
        /// </summary>
        private bool AddOneCombData(int nIndex, string strName, int nType,
                                             string strDes, params PDMS_CaseData[] CaseInfo)
        {
            if (CaseInfo == null)
            {   //输入异常
                return false;
            }

            PDMS_LoadCombData oneLdComb = new PDMS_LoadCombData();

            oneLdComb.p_nIndex = nIndex;
            oneLdComb.p_nType = nType;
            oneLdComb.p_strActive = "ACTIVE";
            oneLdComb.p_strKind = "GEN";
            oneLdComb.p_strName = strName;
            oneLdComb.p_strDes = strDes;
            oneLdComb.m_StrDetail = string.Empty;

            int length = CaseInfo.Length;
            for (int i = 0; i < length; i++)
            {
                // A missing required case abandons the whole combination and discards any cases
                // already gathered; a missing optional case is simply skipped.
                if (!ModelHaveCase(nType, CaseInfo[i].p_strName))
                {
                    if (CaseInfo[i].m_bMustHave)
                    {   //必须有该荷载工况但是工况不存在，则该荷载组合无法添加
                        return false;
                    }
                    else
                    {   //不一定需要该工况，可以忽略
                        continue;
                    }
                }

                // Ratios within 1e-6 of zero leave the case out of both the case list and the
                // formula.
                if (Math.Abs(CaseInfo[i].p_dRatio) <= 1e-6)
                {   //系数为0不需要增加
                    continue;
                }

                oneLdComb.m_arrCase.Add(CaseInfo[i]);

                // Positive ratios get an explicit "+", while negative ones already print their
                // "-", so the terms join into one formula such as "+1.35*DEAD+1.5*LIVE".
                if (CaseInfo[i].p_dRatio > 0)
                {
                    oneLdComb.m_StrDetail += string.Format("+{0}*{1}",
                        CaseInfo[i].p_dRatio, CaseInfo[i].p_strName);
                }
                else
                {
                    oneLdComb.m_StrDetail += string.Format("{0}*{1}",
                        CaseInfo[i].p_dRatio, CaseInfo[i].p_strName);
                }
            }

            if (oneLdComb.m_arrCase.Count > 0)
            {
                // Drops a leading "+" sign. For example, "+1.2*DL-1.4*LL" becomes
                // "1.2*DL-1.4*LL", and if the first ratio is negative its "-" is kept.
                if (oneLdComb.m_StrDetail.StartsWith("+"))
                {
                    oneLdComb.m_StrDetail = oneLdComb.m_StrDetail.Remove(0, 1);
                }

                // The formula text is the duplicate key. Two combinations with the same cases and
                // ratios in the same order are stored once, whatever their index or name.
                if (m_mapExist.ContainsKey(oneLdComb.m_StrDetail))
                {
                    return false;
                }

                m_mapExist.Add(oneLdComb.m_StrDetail, nIndex);

                // An entry already stored under the same index is replaced.
                if (!m_CombPool.ContainsKey(oneLdComb.p_nIndex))
                {
                    m_CombPool.Add(oneLdComb.p_nIndex, oneLdComb);
                }
                else
                {
                    m_CombPool[oneLdComb.p_nIndex] = oneLdComb;
                }
            }

            return true;
        }

        /// <summary>
        /// Type 1 accepts any non-empty name without looking it up; every other type needs the name
        /// to be a key set by SetExistCase.
        /// </summary>
        private bool ModelHaveCase(int nType, string strName)
        {
            if ((nType == 1) && (strName.Length < 1))
            {
                return false;
            }

            if (nType == 1)
            {   //自重是系统适配的
                return true;
            }
            else
            {
                return m_Type2CaseName.ContainsKey(strName);
            }
        }


        /// <summary>
        /// Replaces the map with a fresh one keyed by case name that holds the case type as text.
        /// Dictionary.Add throws if two cases share a name.
        /// </summary>
        private void SetExistCase(IList exitCaseList)
        {
            m_Type2CaseName = new Dictionary<string, string>();
            foreach (STLDCase CaseData in exitCaseList)
            {
                m_Type2CaseName.Add(CaseData.strName, CaseData.nType.ToString());
            }
        }

        /// <summary>
        /// Appends a new STLDCase whose type comes from STLDCase.GetTypeByString applied to the
        /// given text.
        /// </summary>
        private void AddOneLoadCase(List<STLDCase> lstCase, string StrName, string StrType, string StrDes)
        {
            STLDCase aoCase = new STLDCase(StrName, STLDCase.GetTypeByString(StrType), StrDes);
            lstCase.Add(aoCase);
        }

        #endregion

        #region Construct

        /// <summary>
        /// Being private, the constructor can only be called from inside PDMSLoadService.
        /// InitialTemp runs first so that m_LoadRatio exists when it is passed to
        /// ReadLoadCombRatio.
        /// </summary>
        private PDMSLoadService()
        {
            InitialTemp();
            m_Type2CaseName = new Dictionary<string, string>();

            ReadLoadCombRatio(m_LoadRatio);
        }
        /// <summary>
        /// Creates empty ratio data, an empty combination pool and an empty formula-to-index map.
        /// Calling it again discards any combinations gathered so far.
        /// </summary>
        private void InitialTemp()
        {
            m_LoadRatio = new PDMS_LoadRatioData();
            m_CombPool = new Dictionary<int, PDMS_LoadCombData>();
            m_mapExist = new Dictionary<string, int>();
        }

        #endregion
    }





}
