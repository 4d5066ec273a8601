/*
 * Performs 2D tests on Point3D data in the xy plane and ignores z. GetLineIntersectPoint2D is the
 * core segment–segment test. The polygon tests call it for every edge, including the closing edge
 * from the last vertex to the first. IsWithin2DByAngle decides whether a point is inside a polygon
 * by summing signed angles, and IsWithin2D combines it with the edge tests to check whether a
 * whole segment is inside. The GetBulge overloads project 3D points onto a plane and pass the 2D
 * results to GeometryEngine2D.BulgeOfArc.
 */
namespace BELSAZO.Common.Geometry3D
{
  public class GeometryEngine
  {

    public GeometryEngine()
    {
      
    }

    // Get Intersect Point
    public static bool GetLineIntersectPoint2D(Point3D P1, Point3D P2, Point3D P3, Point3D P4, ref Point3D IntersectPoint)
    {
      // a/c is the direction of segment P3P4 and b/d is the direction of segment P1P2.
      double a = P4.x - P3.x;
      double b = P2.x - P1.x;
      double c = P4.y - P3.y;
      double d = P2.y - P1.y;

      double t1 = 0;
      double t2 = 0;
      // e is the 2D cross product of the two directions and f is its negation, so both are nonzero
      // whenever the segments are not parallel.
      double e = a*d-b*c;
      double f = b*c-a*d;

      // Parallel or collinear segments, where e is exactly 0, report no intersection even if they
      // overlap.
      if(e!=0 && f!=0)
      {
	  
	// t1 is the parameter along P1P2 and t2 the parameter along P3P4. For P1(0,0), P2(2,2),
	// P3(0,2), P4(2,0): e = 8, t1 = 4/8 = 0.5, t2 = -4/-8 = 0.5, and the point is (1,1).
	t1= (a*P3.y+c*P1.x-c*P3.x-a*P1.y)/e;
	t2= (b*P1.y+d*P3.x-b*P3.y-d*P1.x)/f;

	// Both parameters may lie up to 1e-5 outside [0,1], so a touch at an endpoint counts as a hit.
	if( t1>-0.00001 && t1<1.00001 && t2>-0.00001 && t2<1.00001) 
	{
	  IntersectPoint.x = P1.x + b*t1;
	  IntersectPoint.y = P1.y + d*t1;
	  IntersectPoint.z = 0;
	  
	  return true;
	}
      }
      // On any miss the output is reset to the origin, so a failed call never leaves the previous
      // result behind.
      IntersectPoint.ChangeValue(0,0,0);
      return false;
    }


    // Find Where is current point
    // in or out.
    // 중점에 대한 각도를 구해서 합한다...
    public static bool IsWithin2DByAngle(Point3DList arPolygon,Point3D point)
    {
      Point3D FPT;
      Point3D LPT;
      FPT = new Point3D();
      LPT = new Point3D();
      Point3D PT;
      int aLen;
      int i = 0;

      if (arPolygon.Count < 3)
      {
        return false;
      }

      FPT= arPolygon[0];
      LPT= arPolygon[0];
      
      FPT.z=0;
      LPT.z=0;

      aLen = arPolygon.Count;

      // Each consecutive vertex pair is tested first, and a point lying on one of those edges is
      // reported as outside. The same pass lets FPT take the smaller and LPT the larger x and y of
      // each vertex.
      for(i=1;i<aLen;i++)
      {
        if (GeometricOperations.CheckAPointExistInALine(point,arPolygon[i-1] ,arPolygon[i]))
		      return false;

		    PT = arPolygon[i];

        if (FPT.x > PT.x)
          FPT.x = PT.x;

        if (FPT.y > PT.y)
          FPT.y = PT.y;

        if (LPT.x < PT.x)
          LPT.x = PT.x;

        if (LPT.y < PT.y)
          LPT.y = PT.y;
      }

      // Points outside the x/y range of the vertices are rejected before any angle work is done.
      if ( (FPT.x <= point.x)  && (FPT.y <= point.y) && (LPT.x >= point.x) && (LPT.y >= point.y) )
      {
        Point3DList Temp = new Point3DList();
        Point3D ATP;
        ATP = new Point3D();
        double x,y,z;


       // Turns each vertex into a unit vector from the query point, so VAngle3D receives direction
       // only.
       for (i=0;i<aLen;i++)
        {
          PT = arPolygon[i];

          x = PT.x - point.x; 
          y = PT.y - point.y;
          z = 0;

	  
	  GMU.MakeUnitV(ref x, ref y, ref z);

	   ATP.ChangeValue(x, y, z);

          Temp.Add(ATP);
        }


        int len = Temp.Count; 
        double angleSumValue = 0;
        double AngleValue = 0;
        double CCWCorrect = 0;
        // Adds the angle between each pair of neighbouring directions, negated when the cross
        // product shows a clockwise turn. Around an inside point the angles add up to ±2π; from an
        // outside point they cancel to about 0. For the centre of a square, the four angles are
        // π/2 each, giving 2π.
        for (i=0;i<len;i++)
        {
          // The last direction is paired with the first, which closes the loop around the polygon.
          if (i==(len-1) )
          {
		if (GMU.VAngle3D(Temp[i],Temp[0] , ref AngleValue))
			{
			if (GMU.IsZero(AngleValue))
			{
			  break;
			}
				PT = Temp[i];
				CCWCorrect = (PT.x * Temp[0].y - Temp[i].y*Temp[0].x);
                    if (CCWCorrect < 0)
                    {
                      AngleValue = -AngleValue;
                    }
                    angleSumValue += AngleValue;
                  }
                }
                else
                {
                  if ( GMU.VAngle3D(Temp[i],Temp[i+1] , ref AngleValue) )
                  {
                    if (!GMU.IsZero(AngleValue))
                    {
			
				PT = Temp[i];
				CCWCorrect = (PT.x * Temp[i+1].y - Temp[i].y*Temp[i+1].x);
                   
                     if (CCWCorrect < 0)
                      {
                        AngleValue = -AngleValue;
                      }
                    angleSumValue += AngleValue;
                    }
                  }
                }
              }
              double SPI= 2*System.Math.PI;
              angleSumValue = System.Math.Abs(angleSumValue);

              // Only a total within 1e-5 of 2π counts as inside.
              if (System.Math.Abs(angleSumValue-SPI) <= 0.00001)
              {
                return true;

              }

      }
            return false;
    }


    // Find whether a given line intersects any polygon or not
    // Use to split lines for holes
    public static bool IsWithin2D(Point3DList arPolygon, Point3D LP1,Point3D LP2)
    {
      Point3D IntP = new Point3D();
      Point3D FirP = new Point3D();
      Point3D SecP = new Point3D();
      int fLen;
      int i;

      fLen = arPolygon.Count;
      
      if(fLen < 3)
      {
	      return false;
      }

      // A segment is inside only if it crosses no edge and both endpoints pass the angle test. An
      // endpoint touching an edge counts as a crossing because of the tolerance in
      // GetLineIntersectPoint2D.
      for (i =0 ; i< fLen ; i++)
      {
        if (i == fLen-1)
        {
          FirP = arPolygon[i];
          SecP = arPolygon[0];
        }
        else
        {
          FirP = arPolygon[i];
          SecP = arPolygon[i+1];
        }
        if (GetLineIntersectPoint2D(LP1,LP2,FirP,SecP, ref IntP))
        {
          return false;
        }
      }

      if ( (IsWithin2DByAngle(arPolygon,LP1)) && (IsWithin2DByAngle(arPolygon,LP2)) )
      {
        return true;
      }
      else
      {
        return false;
      }

    }

    //Use to find the crossed point of line and points.
    public static bool IsIntersect2D(Point3DList arPolygon, Point3D LP1, Point3D LP2, ref Point3D IntersectPoint)
    {
      Point3D FirP;
      Point3D SecP;
      FirP = new Point3D();
      SecP = new Point3D();
      int fLen;
      int i; 

      fLen = arPolygon.Count;

      if (fLen <3)
      {
	 	    return false;
      }

      for (i =0 ; i < fLen ; i++)
      {
        if (i==fLen-1)
        {
          FirP = arPolygon[i];
          SecP = arPolygon[0];
        }
        else
        {
          FirP = arPolygon[i];
          SecP = arPolygon[i+1];
        }
        // Stops at the first edge hit, in vertex order; when nothing is hit, IntersectPoint is
        // left at the origin by the last failed test.
        if (GetLineIntersectPoint2D(LP1,LP2,FirP,SecP,ref IntersectPoint))
        {
          return true;
        }
      }
      return false;
    }
	// Use to find the crossed point of line and points.
	public static bool IsIntersect2D(Point3DList arPolygon, Point3D LP1, Point3D LP2,ref Point3D[] IntersectPoints)  
    {
      Point3D FirP;
      Point3D SecP;
	  Point3D IntersectPoint;	  
      FirP = new Point3D();
      SecP = new Point3D();
	  IntersectPoint=new Point3D();
      int fLen;
      int i; 

      fLen = arPolygon.Count;

      if (fLen <3)
      {
	 	    return false;
      }
	  // The caller's array must have room for two points. One hit is stored but still returns
	  // false; only a second hit returns true. A line passing exactly through a vertex matches
	  // both edges that meet there, so the two stored points can coincide.
	  int idx=0;
      for (i =0 ; i < fLen ; i++)
      {
        if (i==fLen-1)
        {
          FirP = arPolygon[i];
          SecP = arPolygon[0];
        }
        else
        {
          FirP = arPolygon[i];
          SecP = arPolygon[i+1];
        }

        if (GetLineIntersectPoint2D(LP1,LP2,FirP,SecP,ref IntersectPoint))
        {		
			IntersectPoints[idx++]=IntersectPoint;
			if(idx==2)
			{
				return true;
			}          
        }
      }
      return false;
    }

    /// <summary>
    /// Calculate bulge of lwpolyline segment
    /// </summary>
    /// <param name="plane"></param>
    /// <param name="sttPoint"></param>
    /// <param name="endPoint"></param>
    /// <param name="radius"></param>
    /// <param name="inside"></param>
    /// <returns></returns>
    public static double GetBulge(Plane3D plane, Point3D sttPoint, Point3D endPoint, double radius, bool inside)
    { 
      // A null plane is replaced by a default Plane3D before the endpoints are projected into its
      // 2D coordinates.
      if (plane == null) plane = new Plane3D();

      BELSAZO.Common.Geometry2D.Point2D p1, p2; 
      
      Point3D p = plane.GetProjectedPoint(sttPoint);
      p1 = p.ToPoint2D;

      p = plane.GetProjectedPoint(endPoint);
      p2 = p.ToPoint2D;

      return BELSAZO.Common.Geometry2D.GeometryEngine2D.BulgeOfArc(p1, p2, radius, inside);
    }

    public static double GetBulge(Plane3D plane, Point3D sttPoint, Point3D endPoint, Point3D center, bool isCCW)
    {
      if (plane == null) plane = new Plane3D();

      BELSAZO.Common.Geometry2D.Point2D p1, p2, pc;
      

      Point3D p = plane.GetProjectedPoint(sttPoint);
      p1 = p.ToPoint2D;

      p = plane.GetProjectedPoint(endPoint);
      p2 = p.ToPoint2D;

      pc = plane.GetProjectedPoint(center).ToPoint2D;

      return BELSAZO.Common.Geometry2D.GeometryEngine2D.BulgeOfArc(p1, p2, pc, isCCW);
    }
  }

}
