/*
 * Analysis-model elements share AnalysisEntity, which carries a cast-unit type, integer material
 * and section ids, a beta angle, an analysis type, a number, an ID and an update type. Member adds
 * start and end node ids, and Plate adds a thickness plus lists of node ids and openings. Every
 * type here derives from ObjectData, so a TSPool can hold them and hands them back as ObjectData
 * for the caller to cast.
 */
using System;
using Tekla.Structures.Analysis;
using System.Collections.Generic;
using TSCommon.TSBasePool;

namespace TSCommon.Object
{
    public abstract class AnalysisEntity : ObjectData
    {
        public CastUnitTypeEnum CastUnitType { get; set; }

        public int MatID
        {
            get; set;
        }

        public int SectID
        {
            get; set;
        }

        public double BetaAngle
        {
            get; set;
        }

        public TypeEnum Type
        {
            get; set;
        }

        public int Number
        {
            get; set;
        }

        public int ID
        {
            get; set;
        }

        public UPDateEnum UpType
        {
            get; set;
        }

        /// <summary>
        /// Protected, so only Member, Plate or other subclasses create instances.
        /// </summary>
        protected AnalysisEntity()
        { }

        /// <summary>
        /// Values start at 1 and there is no zero member, so a new entity's Type reads as 0, which
        /// matches no name here until it is set.
        /// </summary>
        public enum TypeEnum
        {
            ANALYSIS_TYPE_IGNORE = 1,
            ANALYSIS_TYPE_TRUSS = 2,
            ANALYSIS_TYPE_RIGID_DIAPHRAGM = 3,
            ANALYSIS_TYPE_TENSION_ONLY = 4,
            ANALYSIS_TYPE_COMPRESSION_ONLY = 5,
            ANALYSIS_TYPE_SHELL = 6,
            ANALYSIS_TYPE_SHEAR_WALL = 7,
            ANALYSIS_TYPE_BEAM = 8,
            ANALYSIS_TYPE_MEMBRANE = 9,
            ANALYSIS_TYPE_PLATE = 10,
            ANALYSIS_TYPE_MAT_FOUNDATION = 11,
        }


    }

    public class Member : AnalysisEntity
    {
        public int StartNodeID
        {
            get; set;
        }

        public int EndNodeID
        {
            get; set;
        }
    }

    public class Plate : AnalysisEntity
    {
        public double Thickness
        {
            get;
            set;

        }
        public List<int> Nodes;
        public List<List<int>> Openings;
        /// <summary>
        /// Both lists start empty rather than null; each inner list of Openings is a separate list
        /// of ints.
        /// </summary>
        public Plate()
        {
            this.Nodes = new List<int>();
            this.Openings = new List<List<int>>();
        }
    }
}
