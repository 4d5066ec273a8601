using System;
using System.Collections;

namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Summary description for Floor.
	/// </summary>
	public class Floor : StdObject
	{
		/// <summary>
		/// Thickness of the slab; zero until set, and no check here keeps it positive.
		/// </summary>
		private double		m_dThickness;		//	Thickness
		private long		m_lMaterialID;		//	Material ID
		/// <summary>
		/// Holds boxed long node IDs, which is why the serializer attribute declares items as long;
		/// items of any other type break the cast in GetNodeID.
		/// </summary>
		private ArrayList	m_aNodeIDs;			//	Contains nodes
		private ArrayList	m_aOpenings;		//	Contains Openings
		//
		//	Constructor
		//
		public Floor()
		{
			m_dThickness   = 0.0;			//	Default thickness
			m_lMaterialID  = 0;				//	Default material ID
			m_aNodeIDs     = new ArrayList();
			m_aOpenings    = new ArrayList();
		}
		//
		//	Constructor - initial values are specified
		//
		public Floor(long lID, double dThick, long lMatID)
		{
			m_lID		   = lID;			//	floor ID
			m_dThickness   = dThick;		//	Specified thickness
			m_lMaterialID  = lMatID;		//	Specified material ID
			// Only this constructor marks the floor as an addition; the default one leaves the
			// inherited action at whatever the base sets.
			m_eAction	   = EAction.Add;
			m_aNodeIDs     = new ArrayList();
			m_aOpenings    = new ArrayList();
		}
		//
		//	Added node ID into array
		//
		public int AddNode(long lNodeID)
		{
			// Returns the index the ID was stored at; duplicates are not rejected, so the same
			// node can appear twice.
			return m_aNodeIDs.Add(lNodeID);
		}
		//
		//	Added opening into array
		//
		public void AddOpening(Opening oOpening) {	m_aOpenings.Add(oOpening); }
		//
		//	Clear all nodes + openings
		//
		public void ClearNodes() { m_aNodeIDs.Clear(); }
		public void ClearOpenings() { m_aOpenings.Clear(); }
		//
		//	Get node ID at specified index
		//
		public long GetNodeID(int nIndex) 
		{
			long	lNodeID = 0;
			// Indexes past the end give 0 instead of throwing, so 0 doubles as "no node"; a
			// negative index still throws.
			if (nIndex < m_aNodeIDs.Count)
				lNodeID = (long)m_aNodeIDs[nIndex];
			return lNodeID;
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
		/// Querty for node count
		/// </summary>
		public int NodeCount { get { return m_aNodeIDs.Count; }	}
		/// <summary>
		/// Access to Node ID array
		/// </summary>
		[System.Xml.Serialization.XmlArrayItem("NodeID", typeof(long))]
		[System.Xml.Serialization.XmlArray("NodeIDs")]
		public ArrayList NodeIDs 
		{ 
			get { return m_aNodeIDs; }
			set { m_aNodeIDs = value;}
		}
		//
		//	Querty for opening count
		//
		public int OpeningCount { get { return m_aOpenings.Count; }	}
		//
		// Access to Opening array
		//
		[System.Xml.Serialization.XmlArray("Openings")]
		[System.Xml.Serialization.XmlArrayItem("Opening", typeof(Opening))]
		public ArrayList Openings 
		{ 
			// Returns the live list, so callers that add to it change the floor directly.
			get { return m_aOpenings; }
			set { m_aOpenings = value;}
		}
		//
		//	Access to floor thickness
		//
		public double Thickness
		{
			get { return m_dThickness; }
			set { m_dThickness = value; }
		}
	}
}
