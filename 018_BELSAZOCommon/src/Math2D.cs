/*
 * Provides 2D geometry tests (segment crossing, point in polygon, turn side, angle) and two
 * routines that turn nodes and edges into closed loops. MakeRoom and MaxPoly both refuse input
 * whose edges cross or overlap, build an MGraph, strip arcs that lie on no cycle, and walk the
 * remaining arcs by choosing neighbours with IsBCLeftOfBA. MakeRoom keeps the distinct loops that
 * enclose no other loop's vertex. MaxPoly repeatedly traces a loop from the leftmost edge and
 * removes everything inside it. Both pack their results into flat, count-prefixed arrays of node
 * and edge indices.
 */
using System;

namespace BELSAZO.Common
{
	//Math2D
	public class Math2D
	{
		/// <summary>
		/// Tolerance for the segment tests: two directions count as parallel when cross² ≤
		/// sqrEpsilon·|d0|²·|d1|², and line parameters this close to 0 or 1 are treated as ends.
		/// </summary>
		public static double sqrEpsilon = 0.0020000000949949026;

		//-----------------------------------------------------------------------

		//Method: FindZoneIntersection
		//Purpose: Find  intersection  of two zone. 
		//Parameter: 
		//	u0，u1  -- Zone 1
		//	v0，v1  -- Zone 2
		//	w       -- result which max number size is 2
		//
		//Retrun:  交点数   0, 1, 2
		//

		//两个区间的交点
		protected static int FindZoneIntersection( double u0, double u1, double v0, double v1, ref double[] w )
		{
			// Expects u0 ≤ u1 and v0 ≤ v1. Disjoint intervals give 0. An overlap of positive
			// length gives 2, with its ends in w. Touching at one point gives 1; e.g. [0,1] and
			// [1,2] give w[0] = 1.
			if ( u1 < v0 || u0 > v1 )
				return 0;

			if ( u1 > v0 )
				if ( u0 < v1 )
				{
					if ( u0 < v0 )
						w[0] = v0;
					else
						w[0] = u0;
					if ( u1 > v1 )
						w[1] = v1;
					else
						w[1] = u1;

					return 2;
				}
				else
				{
					w[0] = u0;
					return 1;
				}

			else
			{
				w[0] = u1;
				return 1;
			}
		}
		//----------------------------------------------------------

		//true : 猜交
		protected static int FindCross( double xp0, double yp0, double xd0, double yd0, double xp1, double yp1, double xd1, double yd1 )
		{
			// Segments are p0 + t·d0 and p1 + u·d1 with t and u in [0,1]. Returns 1 for a crossing
			// inside both segments or a collinear overlap of positive length, and 0 otherwise, so
			// segments that meet only at shared endpoints do not count.
			double xOrigin = xp1 - xp0;
			double yOrigin = yp1 - yp0;

			double fRelEps = sqrEpsilon;

			double fDenom = xd0 * yd1 - yd0 * xd1;
			double fSqrDenom = fDenom * fDenom;

			double fSqrLen0 = xd0 * xd0 + yd0 * yd0;
			double fSqrLen1 = xd1 * xd1 + yd1 * yd1;

			double fT;

			// When the segments are not nearly parallel, t and u come from Cramer's rule; e.g.
			// (0,0)+(2,0)t and (1,−1)+(0,2)u give denominator 4, t = 0.5 and u = 0.5.
			if ( fSqrDenom > fRelEps * fSqrLen0 * fSqrLen1 )
			{
				fT = ( xOrigin * yd1 - yOrigin * xd1 ) / fDenom;
				if ( fT <= 0.0 || fT >= 1.0 )
				{
					//结交点在线段外
					return 0;
				}

				double fU = ( xOrigin * yd0 - yOrigin * xd0 ) / fDenom;
				if ( fU <= 0.0 || fU >= 1.0 )
				{
					//结交点在线段外
					return 0;
				}
				// A hit counts only if at least one parameter is more than sqrEpsilon from an end.
				// When both lie that close to ends, control falls through to the collinear test
				// below.
				if ( fRelEps < fT && 1f - fRelEps > fT || fRelEps < fU && 1f - fRelEps > fU )
					return 1;
			}

			// In the parallel case the lines coincide only if the offset p1 − p0 is also nearly
			// parallel to d0; otherwise the segments are apart and 0 is returned.
			double fSqrLenOrigin = ( xOrigin * xOrigin + yOrigin * yOrigin );
			fDenom = xOrigin * yd0 - yOrigin * xd0;
			fSqrDenom = fDenom * fDenom;
			if ( fSqrDenom > fRelEps * fSqrLen0 * fSqrLenOrigin )
			{
				//直线外平行
				return 0;
			}

			// Projects p1 and p1 + d1 onto segment 0 as parameters. E.g. d0 = (2,0), p1 − p0 =
			// (1,0) and d1 = (2,0) give 0.5 and 1.5, which overlap [0,1] on [0.5,1]; that is a
			// 2-point overlap, so it counts as a cross.
			fT = ( xd0 * xOrigin + yd0 * yOrigin ) / fSqrLen0;
			double t10 = fT + ( xd0 * xd1 + yd0 * yd1 ) / fSqrLen0;

			double tmin, tmax;
			if ( fT < t10 )
			{
				tmin = fT;
				tmax = t10;
			}
			else
			{
				tmin = t10;
				tmax = fT;
			}
			double[] w = new double[2];
			int nQuantity = FindZoneIntersection( 0f, 1f, tmin, tmax, ref w );

			if ( nQuantity > 1 )
			{
				//共线重叠
				return 1;
			}
			else
			{
				//共线没有焦点
				return 0;
			}
		}

		//Method: FindIntersection
		//Purpose: Find  intersection  of two Polyline2D. 
		//Parameter: 
		//	p1, d1  -- Polyline2D 1
		//	p2, d2  -- Polyline2D 2
		//	result 交点

		//Retrun:  交点数   0, 1, 2
		//

		protected static int FindIntersection( double xp0, double yp0, double xd0, double yd0, double xp1, double yp1, double xd1, double yd1, out double xIntersect, out double yIntersect )
		{

			// Runs the same tests as FindCross. A non-parallel crossing strictly inside both
			// segments returns 1 with the point p0 + t·d0. The collinear case returns the overlap
			// count; the point is set only when the segments touch at a single parameter and stays
			// (0,0) for 0 or 2.
			xIntersect = 0 ;
			yIntersect = 0 ;

			double xOrigin = xp1 - xp0;
			double yOrigin = yp1 - yp0;

			double fRelEps = sqrEpsilon;

			double fDenom = xd0 * yd1 - yd0 * xd1;
			double fSqrDenom = fDenom * fDenom;

			double fSqrLen0 = xd0 * xd0 + yd0 * yd0;
			double fSqrLen1 = xd1 * xd1 + yd1 * yd1;

			double fT;

			if ( fSqrDenom > fRelEps * fSqrLen0 * fSqrLen1 )
			{
				fT = ( xOrigin * yd1 - yOrigin * xd1 ) / fDenom;
				if ( fT <= 0f || fT >= 1f )
				{
					//结交点在线段外
					return 0;
				}

				double fU = ( xOrigin * yd0 - yOrigin * xd0 ) / fDenom;
				if ( fU <= 0f || fU >= 1f )
				{
					//结交点在线段外
					return 0;
				}
				xIntersect = xp0 + fT * xd0;
				yIntersect = yp0 + fT * yd0;
				return 1;

			}

			double fSqrLenOrigin = ( xOrigin * xOrigin + yOrigin * yOrigin );
			fDenom = xOrigin * yd0 - yOrigin * xd0;
			fSqrDenom = fDenom * fDenom;
			if ( fSqrDenom > fRelEps * fSqrLen0 * fSqrLenOrigin )
			{
				//直线外平行
				return 0;
			}

			fT = ( xd0 * xOrigin + yd0 * yOrigin ) / fSqrLen0;
			double t10 = fT + ( xd0 * xd1 + yd0 * yd1 ) / fSqrLen0;

			double tmin, tmax;
			if ( fT < t10 )
			{
				tmin = fT;
				tmax = t10;
			}
			else
			{
				tmin = t10;
				tmax = fT;
			}
			double[] w = new double[2];
			int nQuantity = FindZoneIntersection( 0f, 1f, tmin, tmax, ref w );



			if ( 1 == nQuantity  )
			{
				//结交点
				xIntersect = xp0 + w[0] * xd0;
				yIntersect = yp0 + w[0] * yd0;

			}


			return nQuantity;
		}


		//功能：判断点C是否在向量BA的左边
		//以向量BA建立坐标系，
		//	若在左边，则 >  0
		//	若在右边，则 <  0
		//	若在线上，则 == 0
		public static int IsBCLeftOfBA( double xA, double yA, double xB, double yB, double xC, double yC )
		{
			// product is the negated cross product of A→B and B→C, so 1 means C lies left of the
			// directed line A→B (a counter-clockwise turn with y up). Example: A = (0,0) and B =
			// (1,0) with C = (1,1) give product −1 and return 1; C = (1,−1) returns −1.
			double xBA = xB - xA;
			double yBA = yB - yA;
			double xCB = xC - xB;
			double yCB = yC - yB;
			double product = -yCB * xBA + xCB * yBA;

			if ( product < 0 )
				return 1;
			else
				if ( product > 0 )
				return -1;
			else
				return 0;
		}

		/// <summary>
		/// 以X轴正方向为0度，计算坐标角度
		/// </summary>

		public static double  Degree( double x, double y )
		{

			// Example: (0, −1) gives Atan2 = −π/2, i.e. −90°, which is shifted to 270.
			double degree = Math.Atan2( y, x );
			degree = degree * 180 / Math.PI;
//由-180 - 180 调整为 0-360；
			if ( degree < 0 )
				degree += 360;
			else
				if ( degree > 360 )
				degree -= 360;
			return degree;
		}

		//判断点P是否在顶点序列PLConVex()是否在多边形边界外
		//注：假定P点均在多边形平面内
		// Return 1: 边界内
		//		  0： 边界上
		//		 -1： 边界外
		public static int IsPointInPoly( double xP, double yP, int nVex, double[] xPoly, double[] yPoly )
		{
			// Starts outside (−1) and flips sign each time a horizontal ray from P toward +x
			// crosses an edge, so an odd number of crossings ends at 1. Each edge runs from vertex
			// i back to j = i − 1, and i = 0 pairs with the last vertex. nVex = 0 yields −1.
			int state = -1;
			int i, j;
			i = 0;
			j = nVex - 1;//j为i的前向点

			while ( i < nVex )
			{
				// reverse the state of the poly if crossing the edge
				double xFirst, yFirst;
				double xSecond, ySecond;
				double f;

				xFirst = xPoly[i];
				yFirst = yPoly[i];
				xSecond = xPoly[j];
				ySecond = yPoly[j];
				// Upward edge from First to Second spanning yP, half-open: yFirst is included and
				// ySecond excluded. f is the cross product of First→Second with First→P. It is
				// positive when P is west of the edge and zero when P lies on the edge, which is
				// reported as the boundary.
				if ( yP < ySecond )
				{
					//左移射线到下顶点下面
					if ( yFirst <= yP )
					{
						f = ( yP - yFirst ) * ( xSecond - xFirst ) - ( xP - xFirst ) * ( ySecond - yFirst );
						if ( f > 0 )
						{
							state = -state;
						}
						else
						if ( f == 0 )
						{
							return 0;
						}
					}
				}
				else
				if ( yP < yFirst )
				{
					//右移射线到下顶点下面
					f = ( yP - yFirst ) * ( xSecond - xFirst ) - ( xP - xFirst ) * ( ySecond - yFirst );
					// On a downward edge, P west of the edge gives f < 0, so the sign test is
					// mirrored.
					if ( f < 0 )
					{
						state = -state;
					}
					else
					if ( f == 0 )
					{
						return 0;
					}
				}
				else
				//上下顶点重叠
				if ( yFirst == yP &&
					ySecond == yP &&
					xP <= Math.Max( xFirst, xSecond ) &&
					xP >= Math.Min( xFirst, xSecond ) )
				{
					return 0;
				}
				j = i;    //j为i的前向顶点
				i++;
			}
			return state;
		}

		//把nP节点形成的nE边形成nRoom个封闭环
		//nP,xP,yP 节点数，节点x坐标，节点y坐标
		//nE,LE,RE 边数，边左节点，边右节点
		//	备注：要求，每一条边必须是有向的， 所有边左右方向一致，即边是对闭合环的顺时针或逆时针方向；
		//	不能出现有向双向边；
		//返回：封闭环数（Rooms_P[]和、Rooms_E[]指向的数组的个数-1）
		//	Rooms_P: 数组结构：封闭环的[节点数，节点趟数(索引)，节点趟数(索引)，节点数][节点数，节点趟数(索引)，节点趟数(索引)，节点数][...] ...
		//	Rooms_E: 数组结构：封闭环的[边数，边趟数(索引)，边趟数(索引)，边数][,边数，边趟数(索引)，边趟数(索引)，边数]，[...] ...
		// nReturn等于-1，错误，有交点；
		public static int MakeRoom( int nP, double[] xP, double[] yP, int nE, int[] LE, int[] RE, out int[] Rooms_P, out int[] Rooms_E )
		{
			int i, j;

			//没有交点判断
			int[] temp = new int[ nP ];

			i = 0;
			// Degrees are tallied in temp while the edge pairs are tested, because a node with at
			// most one edge cannot lie on a loop.
			while ( i < nE )
			{
				for ( j = i + 1; j < nE; j++ )
				{
					if ( FindCross( xP[ LE[ i ] ],
						yP[ LE[ i ] ],
						xP[ RE[ i ] ] - xP[ LE[ i ] ],
						yP[ RE[ i ] ] - yP[ LE[ i ] ],
						xP[ LE[ j ] ],
						yP[ LE[ j ] ],
						xP[ RE[ j ] ] - xP[ LE[ j ] ],
						yP[ RE[ j ] ] - yP[ LE[ j ] ] ) == 1 )
					{
						Rooms_P = new int[ 1 ];
						Rooms_E = new int[ 1 ];

						return -1;
					}
				}
				temp[ LE[ i ] ]++;
				temp[ RE[ i ] ]++;

				i++;
			}

			int countVert = 0;
			i = 0;
			while ( i < nP )
			{
				if ( 1 < temp[ i ] )
				{
					countVert++;
				}
				i++;
			}

			MGraph graph = new MGraph( countVert );
			// Only nodes of degree 2 or more get a compact graph index. relaP maps node → graph
			// vertex (−1 if dropped) and invertRelaP maps back. Edges that touch a dropped node
			// reach AddArc with −1 and are ignored.
			int[] relaP = new int[ nP ];
			int[] invertRelaP = new int[ countVert ];
			int tempP = 0;
			i = 0;
			while ( i < nP )
			{
				if ( 1 < temp[ i ] )
				{
					relaP[ i ] = tempP;
					invertRelaP[ tempP ] = i;
					tempP++;
				}
				else
				{
					relaP[ i ] = -1;
				}

				i++;
			}

			i = 0;
			while ( i < nE )
			{
				graph.AddArc( relaP[ LE[ i ] ], relaP[ RE[ i ] ] );
				i++;
			}

			//初步将接边削掉
			graph.ClearNonLoopElems();

			// Once bridges are gone, each surviving arc seeds one loop walk. sides has one row per
			// seed arc and as many columns as there are arcs.
			int nSide = graph.ArcNum;
			int[,] sides = new int[ nSide, nSide ];
			int[] nSideElem = new int[ nSide ];

			int tempIndex = -1;
			int tempCountElem = 0;
			int tempA = 0;
			int tempB = 0;
			int tempC, tempD;
			int[] tempFlagArry = new int[ countVert ];
			int[] tempArray = new int[ countVert ];
			// Each arc C→D starts a walk. nSideElem stays 0 for a seed that is skipped, so its row
			// in sides is ignored later.
			while ( graph.FindNextArc( tempA, tempB, out tempC, out tempD ) )
			{
				tempIndex++;
				sides[ tempIndex, 0 ] = tempC;
				sides[ tempIndex, 1 ] = tempD;
				tempCountElem = 2;
				int tempCounterClockWise = 0;
				int tempIndexChange = -1;
				// The neighbours of D other than C are split by IsBCLeftOfBA into left ones (flag
				// 1) and the rest; tempIndexChange records the first left one.
				int tempCountLine = graph.FindLinkedArc( tempC, tempD, ref tempArray );
				int InBCLeftOfBA = 0;
				for ( i = 0; i < tempCountLine; i++ )
				{
					InBCLeftOfBA = IsBCLeftOfBA( xP[ invertRelaP[ tempC ] ],
						yP[ invertRelaP[ tempC ] ],
						xP[ invertRelaP[ tempD ] ],
						yP[ invertRelaP[ tempD ] ],
						xP[ invertRelaP[ tempArray[ i ] ] ],
						yP[ invertRelaP[ tempArray[ i ] ] ] );

					if ( 0 < InBCLeftOfBA )
					{
						tempFlagArry[ i ] = 1;
						if ( 0 > tempIndexChange )
						{
							tempIndexChange = i;
						}
						tempCounterClockWise++;
					}
					else
					{
						tempFlagArry[ i ] = 0;
					}
				}
				//存在只有一个点的情况（通常表示，线变换的方向）
				if ( ( InBCLeftOfBA == 0 ) && ( 1 == tempCountLine ) )
				{
					tempA = tempC;
					tempB = tempD;
					continue;
				}

				// The first step fixes the walk's mode. If any neighbour is on the left, the walk
				// runs forward and favours left-hand neighbours; if none is, IsForwardDirect is
				// false and it favours the others. Within a group the choice is a running
				// tournament: the current pick Q is replaced by X when IsBCLeftOfBA(Q, D, X) is −1
				// in forward mode, or 1 in backward mode.
				int tempQes = -1;
				bool IsForwardDirect = true;
				if ( tempCounterClockWise == tempCountLine )
				{
					//逆向
					tempQes = tempArray[ tempIndexChange ];
					for ( i = tempIndexChange + 1; i < tempCountLine; i++ )
					{
						if ( -1 == IsBCLeftOfBA( xP[ invertRelaP[ tempQes ] ],
							yP[ invertRelaP[ tempQes ] ],
							xP[ invertRelaP[ tempD ] ],
							yP[ invertRelaP[ tempD ] ],
							xP[ invertRelaP[ tempArray[ i ] ] ],
							yP[ invertRelaP[ tempArray[ i ] ] ] ) )
						{
							tempQes = tempArray[ i ];
						}
					}
				}
				else if ( 0 == tempCounterClockWise )
				{
					IsForwardDirect = false;
					//顺向
					tempQes = tempArray[ 0 ];
					for ( i = 1; i < tempCountLine; i++ )
					{
						if ( 1 == IsBCLeftOfBA( xP[ invertRelaP[ tempQes ] ],
							yP[ invertRelaP[ tempQes ] ],
							xP[ invertRelaP[ tempD ] ],
							yP[ invertRelaP[ tempD ] ],
							xP[ invertRelaP[ tempArray[ i ] ] ],
							yP[ invertRelaP[ tempArray[ i ] ] ] ) )
						{
							tempQes = tempArray[ i ];
						}
					}
				}
				else
				{
					//交叉
					tempQes = tempArray[ tempIndexChange ];
					for ( i = tempIndexChange + 1; i < tempCountLine; i++ )
					{
						if ( ( tempFlagArry[ i ] >= 1 ) && ( -1 == IsBCLeftOfBA( xP[ invertRelaP[ tempQes ] ],
							yP[ invertRelaP[ tempQes ] ],
							xP[ invertRelaP[ tempD ] ],
							yP[ invertRelaP[ tempD ] ],
							xP[ invertRelaP[ tempArray[ i ] ] ],
							yP[ invertRelaP[ tempArray[ i ] ] ] ) ) )
						{
							tempQes = tempArray[ i ];
						}
					}
				}

				// Loop vertices are stored as graph indices. The walk ends when the next pick is
				// the seed vertex C, which is not stored a second time.
				sides[ tempIndex, tempCountElem ] = tempQes;
				tempCountElem++;
				int i0 = tempD;
				int i1;
				if ( IsForwardDirect )
				{
					while ( true )
					{
						i1 = i0;
						i0 = tempQes;

						// Forward mode: when both sides occur, only left-hand neighbours compete,
						// otherwise all do, and the −1 rule picks the winner.
						tempCountLine = graph.FindLinkedArc( i1, i0, ref tempArray );
						tempIndexChange = -1;
						tempCounterClockWise = 0;
						for ( i = 0; i < tempCountLine; i++ )
						{
							InBCLeftOfBA = IsBCLeftOfBA( xP[ invertRelaP[ i1 ] ],
								yP[ invertRelaP[ i1 ] ],
								xP[ invertRelaP[ i0 ] ],
								yP[ invertRelaP[ i0 ] ],
								xP[ invertRelaP[ tempArray[ i ] ] ],
								yP[ invertRelaP[ tempArray[ i ] ] ] );
							if ( 0 < InBCLeftOfBA )
							{
								tempFlagArry[ i ] = 1;
								if ( 0 > tempIndexChange )
								{
									tempIndexChange = i;
								}
								tempCounterClockWise++;
							}
							else
							{
								tempFlagArry[ i ] = 0;
							}
						}
						if ( ( tempCounterClockWise < tempCountLine ) && ( tempCounterClockWise > 0 ) )
						{
							//交叉
							tempQes = tempArray[ tempIndexChange ];
							for ( i = tempIndexChange + 1; i < tempCountLine; i++ )
							{
								if ( ( tempFlagArry[ i ] >= 1 ) && ( -1 == IsBCLeftOfBA( xP[ invertRelaP[ tempQes ] ],
									yP[ invertRelaP[ tempQes ] ],
									xP[ invertRelaP[ i0 ] ],
									yP[ invertRelaP[ i0 ] ],
									xP[ invertRelaP[ tempArray[ i ] ] ],
									yP[ invertRelaP[ tempArray[ i ] ] ] ) ) )
								{
									tempQes = tempArray[ i ];
								}
							}
						}
						else
						{
							//顺向
							tempQes = tempArray[ 0 ];
							for ( i = 1; i < tempCountLine; i++ )
							{
								if ( -1 == IsBCLeftOfBA( xP[ invertRelaP[ tempQes ] ],
									yP[ invertRelaP[ tempQes ] ],
									xP[ invertRelaP[ i0 ] ],
									yP[ invertRelaP[ i0 ] ],
									xP[ invertRelaP[ tempArray[ i ] ] ],
									yP[ invertRelaP[ tempArray[ i ] ] ] ) )
								{
									tempQes = tempArray[ i ];
								}
							}
						}
						if ( tempQes == tempC )
						{
							break;
						}

						sides[ tempIndex, tempCountElem ] = tempQes;
						tempCountElem++;
					}
				}
				else
				{
					while ( true )
					{
						i1 = i0;
						i0 = tempQes;

						// Backward mode mirrors this. When both sides occur, only non-left
						// neighbours compete, starting at the first one (tempBoder), and the rule
						// uses 1.
						tempCountLine = graph.FindLinkedArc( i1, i0, ref tempArray );
						int tempBoder = -1;
						tempCounterClockWise = 0;
						for ( i = 0; i < tempCountLine; i++ )
						{
							InBCLeftOfBA = IsBCLeftOfBA( xP[ invertRelaP[ i1 ] ],
								yP[ invertRelaP[ i1 ] ],
								xP[ invertRelaP[ i0 ] ],
								yP[ invertRelaP[ i0 ] ],
								xP[ invertRelaP[ tempArray[ i ] ] ],
								yP[ invertRelaP[ tempArray[ i ] ] ] );
							if ( 0 < InBCLeftOfBA )
							{
								tempFlagArry[ i ] = 1;
								tempCounterClockWise++;
							}
							else
							{
								tempFlagArry[ i ] = 0;
								if ( 0 > tempBoder )
								{
									tempBoder = i;
								}
							}
						}
						if ( ( tempCounterClockWise < tempCountLine ) && ( tempCounterClockWise > 0 ) )
						{
							//交叉
							tempQes = tempArray[ tempBoder ];
							for ( i = tempBoder + 1; i < tempCountLine; i++ )
							{
								if ( ( tempFlagArry[ i ] <= 0 ) && ( 1 == IsBCLeftOfBA( xP[ invertRelaP[ tempQes ] ],
									yP[ invertRelaP[ tempQes ] ],
									xP[ invertRelaP[ i0 ] ],
									yP[ invertRelaP[ i0 ] ],
									xP[ invertRelaP[ tempArray[ i ] ] ],
									yP[ invertRelaP[ tempArray[ i ] ] ] ) ) )
								{
									tempQes = tempArray[ i ];
								}
							}
						}
						else
						{
							//顺向
							tempQes = tempArray[ 0 ];
							for ( i = 1; i < tempCountLine; i++ )
							{
								if ( 1 == IsBCLeftOfBA( xP[ invertRelaP[ tempQes ] ],
									yP[ invertRelaP[ tempQes ] ],
									xP[ invertRelaP[ i0 ] ],
									yP[ invertRelaP[ i0 ] ],
									xP[ invertRelaP[ tempArray[ i ] ] ],
									yP[ invertRelaP[ tempArray[ i ] ] ] ) )
								{
									tempQes = tempArray[ i ];
								}
							}
						}
						if ( tempQes == tempC )
						{
							break;
						}

						sides[ tempIndex, tempCountElem ] = tempQes;
						tempCountElem++;
					}
				}
				tempA = tempC;
				tempB = tempD;
				nSideElem[ tempIndex ] = tempCountElem;
			}


			//清理无效边

			int tempTotalP = 0;
			int tempTotalE = 0;

			int[] tempCircle = new int[ nSide ];
			i = 0;

			while ( i < nSide )
			{
				// Puts each loop in canonical form so duplicates can be found: rotate so the
				// smallest graph index comes first, then orient so its smaller neighbour comes
				// second. Example: [5,2,7,3] has minimum 2, next 7 and previous 5; since 7 > 5 it
				// is reversed to [2,5,3,7].
				if ( nSideElem[ i ] > 2 )
				{
					//获取极左端点
					int SeverIndex = 0;
					int tempSever = sides[ i, 0 ];
					for ( j = 1; j < nSideElem[ i ]; j++ )
					{
						if ( sides[ i, j ] < tempSever )
						{
							SeverIndex = j;
							tempSever = sides[ i, j ];
						}
					}

					int tempN = SeverIndex + 1;
					if ( tempN >= nSideElem[ i ] )
					{
						tempN = 0;
					}
					int tempPrev = SeverIndex - 1;
					if ( tempPrev < 0 )
					{
						tempPrev = nSideElem[ i ] - 1;
					}
					if ( sides[ i, tempN ] < sides[ i, tempPrev ] )
					{
						//判断环方向，调整为顺时针
						int a = 0;
						for ( int k = SeverIndex; k < nSideElem[ i ]; k++ )
						{
							tempCircle[ a ] = sides[ i, k ];
							a++;
						}
						for ( int k = 0; k < SeverIndex; k++ )
						{
							tempCircle[ a ] = sides[ i, k ];
							a++;
						}
					}
					else
					{
						int a = 0;
						for ( int k = SeverIndex; k >= 0; k-- )
						{
							tempCircle[ a ] = sides[ i, k ];
							a++;
						}
						for ( int k = nSideElem[ i ] - 1; k > SeverIndex; k-- )
						{
							tempCircle[ a ] = sides[ i, k ];
							a++;
						}
					}

					// Earlier surviving rows already hold canonical form. Equal length and equal
					// elements therefore mean the same loop traced from another arc or in the
					// other direction, and the copy gets length 0. tempTotalP counts the kept
					// loops and tempTotalE their vertices.
					bool nLabel = false;
					for ( int a = 0; a < i; a++ )
					{
						if ( nSideElem[ a ] == nSideElem[ i ] )
						{
							nLabel = true;
							for ( j = 0; j < nSideElem[ a ]; j++ )
							{
								if ( tempCircle[ j ] != sides[ a, j ] )
								{
									nLabel = false;
									break;
								}
							}
							if ( nLabel )
							{
								break;
							}
						}
					}

					if ( !nLabel )
					{
						for ( int a = 0; a < nSideElem[ i ]; a++ )
						{
							sides[ i, a ] = tempCircle[ a ];
						}
						tempTotalP++;
						tempTotalE += nSideElem[ i ];
					}
					else
					{
						nSideElem[ i ] = 0;
					}
				}

				i++;
			}


			//删除包含其他内环
			double[] tempX = new double[ nSide ];
			double[] tempY = new double[ nSide ];
			i = 0;
			while ( i < nSide )
			{
				// Drops any loop that has another loop's vertex strictly inside it, keeping the
				// inner rooms. Totals counted earlier are reduced to match.
				if ( nSideElem[ i ] >= 3 )
				{
					for ( j = 0; j < nSideElem[ i ]; j++ )
					{
						tempX[ j ] = xP[ invertRelaP[ sides[ i, j ] ] ];
						tempY[ j ] = yP[ invertRelaP[ sides[ i, j ] ] ];
					}

					int jj = 0;
					while ( jj < nSide )
					{
						if ( ( nSideElem[ i ] >= 3 ) && ( i != jj ) )
						{
							double xPObj;
							double yPObj;
							for ( int k = 0; k < nSideElem[ jj ]; k++ )
							{
								xPObj = xP[ invertRelaP[ sides[ jj, k ] ] ];
								yPObj = yP[ invertRelaP[ sides[ jj, k ] ] ];
								// Only a vertex strictly inside counts (> 0). Vertices on loop i's
								// boundary, such as those shared by adjacent rooms, do not drop
								// it.
								if ( IsPointInPoly( xPObj, yPObj, nSideElem[ i ], tempX, tempY ) > 0 )
								{
									tempTotalP--;
									tempTotalE -= nSideElem[ i ];
									nSideElem[ i ] = 0;
									break;
								}
							}
							if ( nSideElem[ i ] == 0 )
							{
								break;
							}
						}

						jj++;
					}
				}

				i++;
			}


			//封闭环数
			Rooms_P = new int[ tempTotalP + tempTotalE ];
			Rooms_E = new int[ tempTotalP + tempTotalE ];

			// Each kept room takes 1 + n slots in both arrays. Rooms_P holds [n, node0, …, node
			// n−1] in original node indices. Rooms_E holds [n, edge(node0,node1), …, edge(node
			// n−1,node0)]. Example: square a,b,c,d gives [4,a,b,c,d] and [4,ab,bc,cd,da].
			int tempCountRoomsP = 0;
			int tempCountRoomsE = 0;

			i = 0;
			while ( i < nSide )
			{
				if ( nSideElem[ i ] >= 3 )
				{
					int tempN1, tempN2, tempIndexL;

					//节点个数
					Rooms_P[ tempCountRoomsP ] = nSideElem[ i ];
					tempCountRoomsP++;

					//边个数
					Rooms_E[ tempCountRoomsE ] = nSideElem[ i ];
					tempCountRoomsE++;

					//节点趟数
					Rooms_P[ tempCountRoomsP ] = invertRelaP[ sides[ i, 0 ] ];
					tempCountRoomsP++;

					for ( j = 1; j < nSideElem[ i ]; j++ )
					{
						//节点趟数
						Rooms_P[ tempCountRoomsP ] = invertRelaP[ sides[ i, j ] ];
						tempCountRoomsP++;

						tempN1 = invertRelaP[ sides[ i, j - 1 ] ];
						tempN2 = invertRelaP[ sides[ i, j ] ];
						tempIndexL = -1;
						// Takes the first input edge that joins the two nodes in either direction;
						// if no edge does, an exception is thrown.
						for ( int k = 0; k < nE; k++ )
						{
							if ( ( tempN1 == LE[ k ] ) && ( tempN2 == RE[ k ] ) )
							{
								tempIndexL = k;
								break;
							}
							else if ( ( tempN1 == RE[ k ] ) && ( tempN2 == LE[ k ] ) )
							{
								tempIndexL = k;
								break;
							}
						}

						if ( tempIndexL < 0 )
						{
							throw new Exception( "Edge not find!" );
						}

						//边趟数(索引)
						Rooms_E[ tempCountRoomsE ] = tempIndexL;
						tempCountRoomsE++;
					}

					tempN1 = invertRelaP[ sides[ i, nSideElem[ i ] - 1 ] ];
					tempN2 = invertRelaP[ sides[ i, 0 ] ];
					tempIndexL = -1;
					for ( j = 0; j < nE; j++ )
					{
						if ( ( tempN1 == LE[ j ] ) && ( tempN2 == RE[ j ] ) )
						{
							tempIndexL = j;
							break;
						}
						else if ( ( tempN1 == RE[ j ] ) && ( tempN2 == LE[ j ] ) )
						{
							tempIndexL = j;
							break;
						}
					}
					if ( tempIndexL < 0 )
					{
						throw new Exception( "Edge not find!" );
					}

					//边趟数(索引)
					Rooms_E[ tempCountRoomsE ] = tempIndexL;
					tempCountRoomsE++;
				}

				i++;
			}

			return tempTotalP;
		}

		/// <summary>
		/// Uses the same input, rejection rule and output layout as MakeRoom, but vertices are
		/// original node indices because the graph spans all nP nodes. Each pass traces a loop from
		/// the leftmost edge, removes every arc whose first endpoint lies inside or on that loop,
		/// prunes arcs left off any cycle, and repeats while arcs remain.
		/// </summary>
		public static int MaxPoly( int nP, double[] xP, double[] yP, int nE, int[] LE, int[] RE, out int[] Rooms_P, out int[] Rooms_E )
		{

			int i = 0;
			int j;


			//没有交点判断
			{
				while ( i < nE )
				{
					for ( j = i + 1; j < nE; j++ )
					{
						if ( FindCross( xP[ LE[ i ] ],
								yP[ LE[ i ] ],
								xP[ RE[ i ] ] - xP[ LE[ i ] ],
								yP[ RE[ i ] ] - yP[ LE[ i ] ],
								xP[ LE[ j ] ],
								yP[ LE[ j ] ],
								xP[ RE[ j ] ] - xP[ LE[ j ] ],
								yP[ RE[ j ] ] - yP[ LE[ j ] ] ) == 1 )
						{
							Rooms_P = new int[ 1 ];
							Rooms_E = new int[ 1 ];

							return -1;
						}
					}

					i++;
				}
			}

			MGraph graph = new MGraph( nP );
			for ( i = 0; i < nE; i++ )
			{
				graph.AddArc( LE[ i ], RE[ i ] );
			}

			int nRoom = 0;
			int k;

			graph.ClearNonLoopElems();


			int[,] sides = new int[ graph.ArcNum, graph.ArcNum ];
			int[] nSideElem = new int[ graph.ArcNum ];

			double[] tempX = new double[ graph.ArcNum ];
			double[] tempY = new double[ graph.ArcNum ];


			do
			{
				k = 0;

				//剩余点数目少于3取还未建环
				if ( graph.ArcNum < 3 )
				{
					break;
				}



				//寻找最左端的点作为环的起始点
				int tempA = 0;
				int tempB = 0;
				int tempC;
				int tempD;
				// tempXMax starts at the larger x of the first arc. It then drops to the smallest
				// endpoint x among non-horizontal arcs, and indexX1/indexX2 hold the arc that has
				// it.
				graph.FindNextArc( tempA, tempB, out tempC, out tempD );
				double tempXMax = ( xP[ tempC ] > xP[ tempD ] ) ? ( xP[ tempC ] ) : ( xP[ tempD ] );

				int indexX1 = tempC;
				int indexX2 = tempD;

				tempA = 0;
				tempB = 0;
				while ( graph.FindNextArc( tempA, tempB, out tempC, out tempD ) )
				{
					if ( yP[ tempC ] != yP[ tempD ] )
					{
						if ( xP[ tempC ] < tempXMax )
						{
							tempXMax = xP[ tempC ];
							indexX1 = tempC;
							indexX2 = tempD;
						}
						if ( xP[ tempD ] < tempXMax )
						{
							tempXMax = xP[ tempD ];
							indexX1 = tempC;
							indexX2 = tempD;
						}
					}
					tempA = tempC;
					tempB = tempD;
				}
				// The probe segment starts one unit left of that x, at the height of the chosen
				// arc's midpoint, and runs horizontally to the midpoint. The arc hit with the
				// smallest x becomes the starting edge.
				tempXMax--;

				//寻找与tempXMax—tempYIndex的最近边
				double xMinDist = ( xP[ indexX1 ] + xP[ indexX2 ] ) / 2;
				double yMinDist = ( yP[ indexX1 ] + yP[ indexX2 ] ) / 2;
				tempA = 0;
				tempB = 0;

				double xQ, yQ;
				while ( graph.FindNextArc( tempA, tempB, out tempC, out tempD ) )
				{
					// A proper crossing, or a collinear touch at a single point, that lies left of
					// the current best replaces it.
					int v = FindIntersection( tempXMax, yMinDist, xMinDist - tempXMax, 0, xP[ tempC ], yP[ tempC ], xP[ tempD ] - xP[ tempC ], yP[ tempD ] - yP[ tempC ], out xQ, out yQ );
					if ( 1 == v
						&& ( xQ < xMinDist )
						)
					{
						xMinDist = xQ;
						yMinDist = yQ;
						indexX1 = tempC;
						indexX2 = tempD;
					}
					tempA = tempC;
					tempB = tempD;
				}

				//建环
				int u;
				// The walk starts at the lower endpoint and heads to the upper one.
				if ( yP[ indexX1 ] > yP[ indexX2 ] )
				{
					u = indexX2;
					tempA = indexX1;
				}
				else
				{
					u = indexX1;
					tempA = indexX2;
				}
				sides[ nRoom, 0 ] = u;
				sides[ nRoom, 1 ] = tempA;
				k = 2;

				int[] tempQs = new int[ graph.VexNum ];
				int[] tempFlagQs = new int[ graph.ArcNum ];
				int u0;
				// Each step applies MakeRoom's forward rule. Left-hand neighbours compete when
				// both sides occur, otherwise all neighbours do, and X replaces Q when
				// IsBCLeftOfBA(Q, u, X) is −1. The loop closes on reaching the start vertex.
				while ( true )
				{
					//寻找外部环
					u0 = u;
					u = tempA;

					int n = graph.FindLinkedArc( u0, u, ref tempQs );
					int tempL = -1;
					int InBC;

					int tempCounter = 0;
					for ( i = 0; i < n; i++ )
					{
						InBC = IsBCLeftOfBA( xP[ u0 ], yP[ u0 ], xP[ u ], yP[ u ], xP[ tempQs[ i ] ], yP[ tempQs[ i ] ] );
						if ( 0 < InBC )
						{
							tempFlagQs[ i ] = 1;
							if ( 0 > tempL )
							{
								tempL = i;
							}
							tempCounter++;
						}
						else
						{
							tempFlagQs[ i ] = 0;
						}
					}
					if ( ( tempCounter < n ) && ( tempCounter > 0 ) )
					{
						tempA = tempQs[ tempL ];
						for ( i = tempL + 1; i < n; i++ )
						{
							if ( ( tempFlagQs[ i ] >= 1 ) && ( -1 == IsBCLeftOfBA( xP[ tempA ], yP[ tempA ], xP[ u ], yP[ u ], xP[ tempQs[ i ] ], yP[ tempQs[ i ] ] ) ) )
							{
								tempA = tempQs[ i ];
							}
						}
					}
					else
					{
						tempA = tempQs[ 0 ];
						for ( i = 1; i < n; i++ )
						{
							if ( -1 == IsBCLeftOfBA( xP[ tempA ], yP[ tempA ], xP[ u ], yP[ u ], xP[ tempQs[ i ] ], yP[ tempQs[ i ] ] ) )
							{
								tempA = tempQs[ i ];
							}
						}
					}

					if ( tempA == sides[ nRoom, 0 ] )
					{
						break;
					}
					else
					{
						sides[ nRoom, k ] = tempA;
						k++;
					}
				}


				for ( i = 0; i < k; i++ )
				{
					tempX[ i ] = xP[ sides[ nRoom, i ] ];
					tempY[ i ] = yP[ sides[ nRoom, i ] ];
				}

				//清理被覆盖边
				tempA = 0;
				tempB = 0;

				double tempXP;
				double tempYP;

				// Only each arc's first endpoint is tested. Since ≥ 0 includes points on the loop,
				// the loop's own arcs are removed along with everything inside it.
				while ( graph.FindNextArc( tempA, tempB, out tempC, out tempD ) )
				{
					tempXP = xP[ tempC ];
					tempYP = yP[ tempC ];

					if ( IsPointInPoly( tempXP, tempYP, k, tempX, tempY ) >= 0 )
					{
						graph.SeverArc( tempC, tempD );
					}
					tempA = tempC;
					tempB = tempD;

				}

				// Arcs that lost a neighbour in the cut above may no longer lie on a cycle; they
				// are pruned before the next pass.
				graph.ClearNonLoopElems();
				nSideElem[ nRoom ] = k;
				nRoom++;

			}
			while ( graph.FindNextArc( 0, 0, out i, out j ) );


			int tempTotalE = 0;

			for ( i = 0; i < nRoom; i++ )
			{
				tempTotalE += nSideElem[ i ];
			}

			Rooms_P = new int[ tempTotalE + nRoom ];
			Rooms_E = new int[ tempTotalE + nRoom ];
			int tempCountRoomsP = 0;
			int tempCountRoomsE = 0;

			for ( i = 0; i < nRoom; i++ )
			{
				//节点个数
				Rooms_P[ tempCountRoomsP ] = nSideElem[ i ];
				tempCountRoomsP++;

				//边个数
				Rooms_E[ tempCountRoomsE ] = nSideElem[ i ];
				tempCountRoomsE++;

				//节点趟数
				Rooms_P[ tempCountRoomsP ] = sides[ i, 0 ];
				tempCountRoomsP++;

				for ( j = 1; j < nSideElem[ i ]; j++ )
				{
					//节点趟数
					Rooms_P[ tempCountRoomsP ] = sides[ i, j ];
					tempCountRoomsP++;

					int tempN1 = sides[ i, j - 1 ];
					int tempN2 = sides[ i, j ];
					int tempIndexL = -1;
					for ( int a = 0; a < nE; a++ )
					{
						if ( ( tempN1 == LE[ a ] ) && ( tempN2 == RE[ a ] ) )
						{
							tempIndexL = a;
							break;
						}
						else if ( ( tempN1 == RE[ a ] ) && ( tempN2 == LE[ a ] ) )
						{
							tempIndexL = a;
							break;
						}
					}

					if ( tempIndexL < 0 )
					{
						throw new Exception( "Edge not find!" );
					}



					//边趟数(索引)
					Rooms_E[ tempCountRoomsE ] = tempIndexL;
					tempCountRoomsE++;

				}

				int tempN3 = sides[ i, nSideElem[ i ] - 1 ];
				int tempN4 = sides[ i, 0 ];
				int tempIndexL2 = -1;
				for ( j = 0; j < nE; j++ )
				{
					if ( ( tempN3 == LE[ j ] ) && ( tempN4 == RE[ j ] ) )
					{
						tempIndexL2 = j;
						break;
					}
					else if ( ( tempN3 == RE[ j ] ) && ( tempN4 == LE[ j ] ) )
					{
						tempIndexL2 = j;
						break;
					}
				}
				if ( tempIndexL2 < 0 )
				{
					throw new Exception( "Edge not find!" );
				}

				//边趟数(索引)
				Rooms_E[ tempCountRoomsE ] = tempIndexL2;
				tempCountRoomsE++;

			}

			return nRoom;

		}


	}
}
