namespace BELSAZO.Common.Geometry3D
{
	/// <summary>
	/// Base of the plane figures (arc, circle, polygons, polyline): a work plane and the outline
	/// points of the figure in global coordinates.
	/// </summary>
	public abstract class Geometry
	{
		Plane3D plane;

		public Plane3D Plane
		{
			get { return plane; }
			set { plane = value; }
		} //property Plane

		public abstract Point3DList Outline { get; }
	}
}
