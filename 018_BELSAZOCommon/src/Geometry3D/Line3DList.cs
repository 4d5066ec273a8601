/*
 * Collects Line3D segments in an untyped ArrayList; the indexer casts items back, and AddList
 * appends the other list's same Line3D objects, not copies.
 */
using System.Collections;

namespace BELSAZO.Common.Geometry3D
{
	/// <summary>
	/// Line3D의 일차원 배열
	/// </summary>
	public class Line3DList
	{
		ArrayList arrayList = new ArrayList(); //List of Line3D..

		public int Count
		{
			get { return arrayList.Count; }
		}

		public Line3D this[int index]
		{
			get { return (Line3D)arrayList[index]; }
		}

		public void Add(Line3D line)
		{
			arrayList.Add(line);
		}

		public void AddList(Line3DList addList)
		{
			// A null list adds nothing.
			if (addList == null)
				return;
			for (int i = 0; i < addList.Count; i++)
				arrayList.Add(addList[i]);
		}
	}
}
