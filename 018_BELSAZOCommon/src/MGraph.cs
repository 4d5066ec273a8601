/*
 * Keeps an undirected graph as an adjacency matrix in which 1 marks an arc, INFINITY marks no arc
 * and the diagonal is 0; AddArc and SeverArc write both [a,b] and [b,a] and keep arcnum in step.
 * FindNextArc lists the arcs one at a time when each result is fed back in. ClearNonLoopElems
 * combines that walk with ShortestPath to remove every arc that lies on no cycle.
 */
namespace BELSAZO.Common
{
	internal class MGraph
	{

		private int[,] arcs;
		private int arcnum;
		public int ArcNum
		{
			get
			{
				return arcnum;
			}
		}
		private int vexnum;
		public int VexNum
		{
			get
			{
				return vexnum;
			}
		}
		private const int INFINITY = 10000;
		public MGraph( int vexnum )
		{
			this.vexnum = vexnum;
			arcs = new int[ vexnum, vexnum ];
			for ( int i = 0; i < vexnum; i++ )
			{
				for ( int j = 0; j < vexnum; j++ )
				{
					arcs[ i, j ] = INFINITY;
				}
				arcs[ i, i ] = 0;
			}
		}

		public void AddArc( int vA, int vB )
		{
			// Negative vertices, such as the -1 passed for dropped nodes, are ignored, and so are
			// self-loops; an arc that already exists is not counted twice.
			if ( vA < 0 || vB < 0 || vA == vB )
			{
				return;
			}
			if ( 1 != arcs[ vA, vB ] )
			{
				arcs[ vA, vB ] = 1;
				arcs[ vB, vA ] = 1;
				arcnum++;
			}
		}
		public void SeverArc( int vA, int vB )
		{
			if ( vA < 0 || vB < 0 || vA == vB )
			{
				return;
			}
			if ( 1 == arcs[ vA, vB ] )
			{
				arcs[ vA, vB ] = INFINITY;
				arcs[ vB, vA ] = INFINITY;
				arcnum--;
			}
		}
		public int GetArc( int vA, int vB )
		{
			return arcs[ vA, vB ];
		}
		public int FindLinkedArc( int vA, int vB, ref int[] vCs )
		{
			int count = 0;
			for ( int j = 0; j < vexnum; j++ )
			{
				if ( vA != j && arcs[ vB, j ] != 0 && arcs[ vB, j ] < INFINITY )
				{
					vCs[ count ] = j;
					count++;
				}
			}
			return count;
		}
		public int FindArc( int vA, ref int[] vBs )
		{
			int count = 0;
			for ( int j = 0; j < vexnum; j++ )
			{
				if ( arcs[ vA, j ] != 0 && arcs[ vA, j ] < INFINITY )
				{
					vBs[ count ] = j;
					count++;
				}
			}
			return count;
		}
		/// <summary>
		/// Scans the upper triangle row by row from just after (vA, vB). Feeding each result back,
		/// starting from (0,0), visits each arc once; e.g. arcs {0-2, 1-3} give (0,2), then (1,3),
		/// then false.
		/// </summary>
		public bool FindNextArc( int vA, int vB, out int vC, out int vD )
		{
			if ( vB < vA )
			{
				vB = vA;
			}
			for ( int j = vB + 1; j < vexnum; j++ )
			{
				if ( 1 == arcs[ vA, j ] )
				{
					vC = vA;
					vD = j;
					return true;
				}
			}
			for ( int i = vA + 1; i < vexnum; i++ )
			{
				for ( int j = i + 1; j < vexnum; j++ )
				{
					if ( 1 == arcs[ i, j ] )
					{
						vC = i;
						vD = j;
						return true;
					}
				}
			}
			vC = -1;
			vD = -1;
			return false;
		}
		/// <summary>
		/// Dijkstra from v with unit weights. steps receives d, its predecessor and so on back to
		/// v, with v itself left out, and the arc count is returned. It returns 0 when d is v or
		/// unreachable. Example: v→a→d gives steps [d, a] and returns 2.
		/// </summary>
		public int ShortestPath( int v, int d, ref int[] steps )
		{
			int[] found = new int[ vexnum ];//S集中元素=1
			int[] dist = new int[ vexnum ];//存放最短距离值
			int[] path = new int[ vexnum ];//起始点V到d的最短路径
			int nstep = 0;
			//初始化
			for ( int i = 0; i < vexnum; i++ )
			{
				dist[ i ] = arcs[ v, i ];
				found[ i ] = 0;
				if ( i != v && dist[ i ] < INFINITY )
				{
					path[ i ] = v;
				}
				else
				{
					path[ i ] = -1;
				}
			}
			found[ v ] = 1;
			dist[ v ] = 0;
			for ( int i = 0; i < vexnum - 1; i++ )
			{
				int min = INFINITY;
				int vt = v;
				for ( int j = 0; j < vexnum; j++ )
				{
					if ( found[ j ] == 0 && dist[ j ] < min )
					{
						vt = j;
						min = dist[ j ];
					}
				}

				found[ vt ] = 1;//加入S集
				for ( int k = 0; k < vexnum; k++ )
				{
					if ( found[ k ] == 0 && arcs[ vt, k ] < INFINITY && dist[ vt ] + arcs[ vt, k ] < dist[ k ] )
					{
						dist[ k ] = dist[ vt ] + arcs[ vt, k ];
						path[ k ] = vt;
					}
				}
			}
			if ( path[ d ] >= 0 )
			{
				while ( v != d )
				{
					steps[ nstep ] = d;
					nstep++;
					d = path[ d ];
				}
			}

			return nstep;

		}
		//清除非回路
		public void ClearNonLoopElems()
		{
			int vA = 0;
			int vB = 0;
			int vc, vd;
			int[] steps = new int[ vexnum ];
			// Each arc is cut and put back only if its ends are still joined another way, so the
			// arcs left cut are bridges, such as a pendant edge hanging off a triangle.
			while ( FindNextArc( vA, vB, out vc, out vd ) )
			{
				SeverArc( vc, vd );
				if ( this.ShortestPath( vc, vd, ref steps ) > 0 )
				{
					this.AddArc( vc, vd );
				}
				vA = vc;
				vB = vd;
			}
		}

	}
}
