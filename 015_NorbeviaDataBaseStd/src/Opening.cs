using System;
using System.Collections;

namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Summary description for Opening.
	/// </summary>
	public class Opening : StdObject
	{
		/// <summary>
		/// Holds boxed long node IDs; items of any other type break the cast in GetNodeID.
		/// </summary>
		private ArrayList	m_aNodeIDs;			//	Contains Node IDs
		//
		//	Constructor
		//
		public Opening()
		{
			m_aNodeIDs   = new ArrayList();
		}
		//
		//	Constructor - initial values are specified
		//
		public Opening(long lID)
		{
			m_lID		   = lID;			//	Opening ID
			// Only this constructor marks the opening as an addition.
			m_eAction	   = EAction.Add;
			m_aNodeIDs     = new ArrayList();
		}
		//
		//	Added node ID into array
		//
		public int AddNode(long lNodeID)
		{
			// Returns the index the ID was stored at; duplicates are allowed.
			return m_aNodeIDs.Add(lNodeID);
		}
		//
		//	Clear all nodes
		//
		public void ClearNodes() { m_aNodeIDs.Clear(); }
		//
		//	Get node ID at specified index
		//
		public long GetNodeID(int nIndex) 
		{
			long	lNodeID = 0;
			// Past the end gives 0, so 0 means "no node"; a negative index still throws.
			if (nIndex < m_aNodeIDs.Count)
				lNodeID = (long)m_aNodeIDs[nIndex];
			return lNodeID;
		}
		/// <summary>
		/// Queyr for node count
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
	}
}
