/*
 * Keeps an ordered, untyped list of Geometry items and forwards adding, inserting, removing,
 * clearing and reversing to it.
 */
using System;
using System.Collections;

namespace BELSAZO.Common.Geometry3D
{
	public class GeometryPath
	{
		public ArrayList Geometries
		{
            get { return geometries; }
            set { geometries = value; }
		}

		public double Count
		{
			get
			{
				// Reports -1 rather than 0 when the list has been set to null through Geometries.
				if(geometries == null)
					return -1;
				else
					return geometries.Count;
			}
		}

		private ArrayList geometries;

		public GeometryPath()
		{
			geometries = new ArrayList();
		}

		public void Add(Geometry geoItem)
		{
			geometries.Add(geoItem);
		}

		public void Contains(Geometry geoItem)
		{
			geometries.Contains(geoItem);
		}

		public void Insert(int index, Geometry geoItem)
		{
			geometries.Insert(index, geoItem);
		}

		public void Remove(Geometry geoItem)
		{
			geometries.Remove(geoItem);
		}

		public void RemoveAt(int index)
		{
			geometries.RemoveAt(index);
		}

		public void RemoveAll()
		{
			geometries.Clear();
		}

		public void Reverse()
		{
			geometries.Reverse();
		}
	}
}
