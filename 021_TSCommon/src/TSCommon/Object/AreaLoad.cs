/*
 * Holds a load spread over the plate PlateID in the load group LoadGroupID, given by a direction,
 * a list of magnitudes and a list of position points.
 */
using System;
using System.Collections.Generic;
using TSCommon.TSBasePool;
using TSCommon.Geometry3d;
using Tekla.Structures.Analysis;

namespace TSCommon.Object
{
    public class AreaLoad : ObjectData
    {
        public AnalysisDecomposedLoadDirectionEnum Direction { get; set; }
        public List<double> Magnitudes;
        public int PlateID { get; set; }
        public List<Point> Positions;
        public int ID { get; set; }
        public int LoadGroupID { get; set; }
        
        /// <summary>
        /// Both lists start empty; nothing ties the count of Magnitudes to the count of Positions.
        /// </summary>
        public AreaLoad()
        {
            this.Positions = new List<Point>();
            this.Magnitudes = new List<double>();
        }
    }
}
