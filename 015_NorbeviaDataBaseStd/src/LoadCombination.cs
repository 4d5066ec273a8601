/*
 * Holds a named load combination as a list of terms, each pairing a factor with a load case ID.
 * AddTerm appends terms, GetTermAt reads them back by index, and XML serialization writes them as
 * a Terms element with Term children.
 */
using System;
using System.Collections;

namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Summary description for LoadCombination.
	/// </summary>
	public class LoadCombination: StdObject
	{
		private ArrayList	m_aLoadComboTerms;		
		private string		m_strName;				
		//
		//	Constructor
		//
		public LoadCombination()
		{
			m_aLoadComboTerms = new ArrayList();
		}
		//
		//	Copy ctor
		//
		public LoadCombination(LoadCombination oLoadCombo)
		{
			m_lID = oLoadCombo.m_lID;
			m_strName = oLoadCombo.m_strName;
			m_aLoadComboTerms = new ArrayList();
			// Each term is rebuilt from its factor and load case ID, so the new list holds its own
			// term instances.
			foreach(SLoadComboTerm	sTermOld in oLoadCombo.m_aLoadComboTerms)
			{
				SLoadComboTerm	sTerm = new SLoadComboTerm(sTermOld.Factor, sTermOld.LoadCaseID);
				m_aLoadComboTerms.Add(sTerm);
			}
		}
		//
		//	Constructor - initial values are specified
		//
		public LoadCombination(long lID)
		{
			m_lID				= lID;
			m_aLoadComboTerms	= new ArrayList();
		}
		//
		//	Added term to combo
		//
		public long AddTerm(double dFactor, long lLoadCaseID)
		{
			// Returns the zero-based index from ArrayList.Add, widened to long.
			return m_aLoadComboTerms.Add(new SLoadComboTerm(dFactor, lLoadCaseID));		
		}
		//
		//	Get specified item in ArrayList
		//
		public long GetTermAt(int nIndex, out SLoadComboTerm sTerm) 
		{
			// Returns 1 with the stored term when the index is below the count, else 0 with a
			// default term.
			if (nIndex < m_aLoadComboTerms.Count)
			{
				sTerm = (SLoadComboTerm)m_aLoadComboTerms[nIndex];
				return 1;
			}
			else
			{
				sTerm = new SLoadComboTerm();
				return 0;
			}
		}
		//
		//	Get Term Count
		//
		public long GetTermCount()
		{
			long lCount = 0;
			// The Terms setter can store null, so a null list counts as zero terms.
			if (null != m_aLoadComboTerms)
			{
				lCount = m_aLoadComboTerms.Count;
			}
			return lCount;
		}
		/// <summary>
		///	Access to Load Combination Name
		/// </summary>
		public string Name
		{
			get { return m_strName; }
			set { m_strName = value; }
		}
		[System.Xml.Serialization.XmlArrayItem("Term", typeof(SLoadComboTerm))]
		[System.Xml.Serialization.XmlArray("Terms")]
		public ArrayList Terms
		{
			get { return m_aLoadComboTerms; }
			set { m_aLoadComboTerms = value; }
		}
	}
}
