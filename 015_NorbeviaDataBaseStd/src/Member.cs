using System;
using System.Collections;

namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Summary description for Member.
	/// </summary>
	public class Member : StdObject
	{
		/// <summary>
		/// Elements must chain end to start, each one's Node1 equal to the previous Node2.
		/// </summary>
		private	ArrayList			m_aElements;		//	Element List
		private	double				m_dAngle;			//	Angle
		private	EMemberType			m_eType;			//	Member Type
		private	long				m_lMaterialID;		//	Material ID
		private	long				m_lSectionID;		//	Section ID
		private	SFrameRelease		m_sRelease1;		//	Releases at start
		private	SFrameRelease		m_sRelease2;		//	Releases at end
		//
		//	Constructor
		//
		public Member()
		{
			m_eType				= EMemberType.None;
			m_aElements			= new ArrayList();
			m_sRelease1			= new SFrameRelease();
			m_sRelease2			= new SFrameRelease();
		}
		//
		//	Copy constructor
		//
		public Member(Member oMember)
		{
			m_lID			= oMember.m_lID;
			m_eType			= oMember.m_eType;
			m_eAction		= oMember.m_eAction;
			// Releases are assigned, not rebuilt, so whether they are shared depends on
			// SFrameRelease.
			m_sRelease1		= oMember.m_sRelease1;
			m_sRelease2		= oMember.m_sRelease2;
			// The list is new but holds the same ElementLink objects as the source.
			m_aElements		= new ArrayList();
			// Angle, material and section are copied by value.
			m_dAngle		= oMember.m_dAngle;
			m_lMaterialID	= oMember.m_lMaterialID;
			m_lSectionID	= oMember.m_lSectionID;
			foreach(ElementLink oElement in oMember.m_aElements)
			{
				m_aElements.Add(oElement);
			}
		}
		//
		//	Constructor - initial values are specified
		//
		public Member(long lMemberID, EMemberType eType)
		{
			m_lID			= lMemberID;
			m_eType			= eType;
			m_eAction		= EAction.Add;
			m_aElements		= new ArrayList();
			m_sRelease1		= new SFrameRelease();
			m_sRelease2		= new SFrameRelease();
		}
		/// <summary>
		///	Add element to member
		///		return index to added item
		///		if the element is not consecutive, it will return -1
		/// </summary>
		public int AddElement(ElementLink oElement)
		{
			// Every successful add returns 0, not the element's index.
			int nRet = 0;
			int nCount = m_aElements.Count;
			if (nCount == 0)
			{
				m_aElements.Add(oElement);
				return nRet;
			}
			// The new element joins only if it starts where the last one ends, e.g. last 3→7
			// accepts 7→9 but rejects 8→9.
			ElementLink oExist = m_aElements[nCount-1] as ElementLink;
			if (null == oExist)
				return nRet;	//	what's wrong?
			if (oExist.Node2 == oElement.Node1)
			{
				m_aElements.Add(oElement);
				return nRet;
			}
			// A break in the chain returns -1 and leaves the list unchanged.
			return -1;
		}
		//
		//	Get Element at specified index
		//
		public ElementLink GetElement(int nIndex)
		{
			ElementLink	oElement = null;
			// Out-of-range or non-ElementLink entries give null; a negative index still throws.
			if (nIndex < m_aElements.Count)
			{
				oElement = m_aElements[nIndex] as ElementLink;
			}
			return oElement;
		}
		/// <summary>
		///	Get the end node from the member
		/// </summary>
		public long GetEndNode()
		{
			// Returns -1 when the member has no elements.
			long    lID = -1;
			if (m_aElements.Count > 0)
			{
				ElementLink oElement = m_aElements[m_aElements.Count-1] as ElementLink;
				lID = oElement.Node2;
			}
			return lID;
		}
		/// <summary>
		/// Get Member type string
		/// </summary>
		public string GetMemberTypeString()
		{
			// Any type outside the listed cases also reads as "None".
			string strType = "None";
			switch (m_eType)
			{
				case EMemberType.None : { return strType; }
				case EMemberType.Beam : { return "Beam"; }
				case EMemberType.Column : { return "Column"; }
				case EMemberType.Brace : { return "Brace"; }
				case EMemberType.Footing : { return "Footing"; }
			}
			return strType;
		}
		//
		//	Get the start node from the member
		//
		public long GetStartNode()
		{
			// Returns -1 when the member has no elements.
			long    lID = -1;
			if (m_aElements.Count > 0)
			{
				ElementLink oElement = m_aElements[0] as ElementLink;
				lID = oElement.Node1;
			}
			return lID;
		}
		/// <summary>
		/// Access to Angle about X axis
		/// </summary>
		public double Angle
		{
			get { return m_dAngle; }
			set
			{
				m_dAngle = value;
			}
		}
		public int ElementCount
		{
			get { return m_aElements.Count; }
		}
		[System.Xml.Serialization.XmlArrayItem("Element", typeof(ElementLink))]
		[System.Xml.Serialization.XmlArray("Elements")]
		public ArrayList Elements
		{
			get { return m_aElements; }
			set { m_aElements = value; }
		}
		/// <summary>
		/// Access to Material ID
		/// </summary>
		public long MaterialID
		{
			get { return m_lMaterialID; }
			set { m_lMaterialID = value;}
		}
		/// <summary>
		/// MemberEnd1 Release
		/// </summary>
		public SFrameRelease Release1
		{
			get { return m_sRelease1; }
			set { m_sRelease1 = value;}
		}
		/// <summary>
		/// MemberEnd2 Release
		/// </summary>
		public SFrameRelease Release2
		{
			get { return m_sRelease2; }
			set { m_sRelease2 = value;}
		}
		/// <summary>
		/// Access to Section ID
		/// </summary>
		public long SectionID
		{
			get { return m_lSectionID; }
			set { m_lSectionID = value;}
		}
		/// <summary>
		/// Access to Member Type
		/// </summary>
		public EMemberType Type
		{
			get	{ return m_eType; }
			set	{ m_eType = value; }
		}
	}
}
