using System;
using Geometry;

namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Summary description for Node.
	/// </summary>
	public class Node: StdObject, System.IComparable
	{
		/// <summary>
		/// Tolerance kept with the node for coordinate comparisons.
		/// </summary>
		private const double m_dPrecision = 0.0001;
		//
		//	Data Members
		//
		PointXYZ		m_oPoint;
		//
		//	Constructor
		//
		public Node()
		{
			m_oPoint		= new PointXYZ();
		}
		//
		//	Copy
		//
		public Node(Node oNode)
		{
			m_lID		= oNode.m_lID;
			// The point is copied so the copy can move without moving the source.
			m_oPoint	= new PointXYZ(ref oNode.m_oPoint);
		}
		//
		//	Initial Constructor
		//
		public Node(long lNodeID, double dX, double dY, double dZ)
		{
			m_lID		= lNodeID;
			m_oPoint	= new PointXYZ(dX, dY, dZ);
		}
		#region IComparable 멤버

		public int CompareTo(object oObj)
		{
			Node	oNode	= oObj as Node;
			if (null != oNode)
				return m_oPoint.CompareTo(oNode.m_oPoint);
			// Anything that is not a Node sorts before this one.
			return 1;
		}
		public int CompareTo(object oObj, double dPrecision)
		{
			Node	oNode	= oObj as Node;
			if (null != oNode)
				return m_oPoint.CompareTo(oNode.m_oPoint, dPrecision);
			return 1;
		}
		#endregion

		/// <summary>
		/// Point Class
		/// </summary>
		public PointXYZ Point
		{
			get	{	return m_oPoint;	}
			set	{	m_oPoint	= value;	}
		}
		//
		//	GetHashCode is required for Equal comparision
		//
		public override bool Equals(object obj)
		{
			// Equality uses only the point, so two nodes with different IDs at the same location
			// are equal.
			if(obj == null || !(obj is Node))
				return false;
			// two structure are the same, if their data are sama
			return Point.Equals( (obj as Node).Point );
		}
     
		//    Summery:
		//     Serves as a hash function for a particular type, suitable for use in hashing algorithms
		//     and data structures like a hash table.
		//
		//    Returns:
		//     A hash code for the current System.Object.
		public override int GetHashCode()
		{
			
			// return the point hash, matching the point-based Equals
			return m_oPoint.GetHashCode() ;
		}
	}
}
