/*
 * Converts Tekla analysis load objects into TSCommon objects and stores each one in one of five
 * TSPools, keyed by its integer ID. The Read overloads cover load groups and decomposed member,
 * node and area loads. Load groups must be read before member and nodal loads, because those look
 * up their group in m_TsLoadGroupPool. Reading member loads also uses the members and nodes
 * already held in the shared TSManager.INST analysis entity pool to find each member's length.
 * Init empties all five pools so a new read can start.
 */
using System;

using Tekla.Structures.Model;
using Tekla.Structures;
using Tekla.Structures.Model.UI;
using Tekla.Structures.Geometry3d;

using TSCommon;
using TSCommon.TSBasePool;

    using POINT = TSCommon.Geometry3d.Point;
    using VECTOR = TSCommon.Geometry3d.Vector;


using Tekla.Structures.Analysis;

namespace TS2017.ModelManager
{
    public class LoadManager
    {
        #region Fields
        public TSPool m_TsLoadCasePool = null;
        public TSPool m_TsLoadGroupPool = null;
        public TSPool m_TsMembLoadPool = null;
        public TSPool m_TsNodalLoadPool = null;
        public TSPool m_TsAreaLoadPool = null;
        #endregion Fields


        #region Constructors
        public LoadManager()
        {
            m_TsLoadCasePool = new TSPool();
            m_TsLoadGroupPool = new TSPool();
            m_TsMembLoadPool = new TSPool();
            m_TsNodalLoadPool = new TSPool();
            m_TsAreaLoadPool = new TSPool();
        }
        #endregion Constructors



        #region Load UploadProperties
        public void Init()
        {
            m_TsLoadCasePool.Clear();
            m_TsLoadGroupPool.Clear();
            m_TsMembLoadPool.Clear();
            m_TsNodalLoadPool.Clear();
            m_TsAreaLoadPool.Clear();
        }
        public void AfterClear()
        {

        }
        /// <summary>
        /// Copies one analysis load group into a TSCommon LoadGroup and also into its nested
        /// TeklaLoadGroup, which keeps the Tekla direction, compatibility and type fields.
        /// </summary>
        public void Read(Tekla.Structures.Analysis.AnalysisLoadGroup analysisLoadGroup)
        {
            TSCommon.Object.LoadGroup tsLoadGroup = new TSCommon.Object.LoadGroup();
            tsLoadGroup.ID = analysisLoadGroup.ID.ID;
            tsLoadGroup.Name = analysisLoadGroup.Name;
            // Converts the type by a direct enum cast, so the TSCommon enum values have to line up
            // numerically with the Tekla ones.
            tsLoadGroup.Type = (TSCommon.Object.LoadGroup.LoadGroupType)analysisLoadGroup.Type;

            tsLoadGroup.TeklaLoadGroup = new TSCommon.Object.AnalysisLoadGroup();
            tsLoadGroup.TeklaLoadGroup.Compatible = analysisLoadGroup.Compatible;
            tsLoadGroup.TeklaLoadGroup.Direction = (TSCommon.Object.AnalysisLoadGroup.LoadGroupDirectionEnum)analysisLoadGroup.Direction;
            tsLoadGroup.TeklaLoadGroup.Incompatible = analysisLoadGroup.Incompatible;
            tsLoadGroup.TeklaLoadGroup.Name = analysisLoadGroup.Name;
            TSCommon.Object.AnalysisLoadGroup.LoadGroupTypeEnum loadGroupType = TSCommon.Object.AnalysisLoadGroup.LoadGroupTypeEnum.NOT_DEFINED;
            loadGroupType = (TSCommon.Object.AnalysisLoadGroup.LoadGroupTypeEnum)analysisLoadGroup.Type;
            tsLoadGroup.TeklaLoadGroup.Type = loadGroupType;
            tsLoadGroup.TeklaLoadGroup.LoadGroupID = analysisLoadGroup.LoadGroupID.ID;

            // Stored under its model ID so member and nodal loads can find it later through
            // ModelLoadGroupID.
            m_TsLoadGroupPool[tsLoadGroup.ID] = tsLoadGroup;
        }
        public void Read(Tekla.Structures.Analysis.AnalysisDecomposedMemberLoad analysisMemberLoad)
        {
            TSCommon.Object.MemberLoad tsMembLoad = new TSCommon.Object.MemberLoad();
            tsMembLoad.ID = analysisMemberLoad.ID.ID;
            tsMembLoad.BeamId = analysisMemberLoad.ObjectAttachedToID.ID;          
            // Collapses the coordinate code to a flag: 1 for global coordinates and 0 for any
            // other code. The full enum value is kept in TeklaMemberLoad.
            tsMembLoad.CSCode = ((TSCommon.Object.AnalysisDecomposedMemberLoad.LoadCoordinateEnum)analysisMemberLoad.CSCode == TSCommon.Object.AnalysisDecomposedMemberLoad.LoadCoordinateEnum.USE_GLOBAL_COORDINATES) ? 1 : 0;

            TSCommon.Object.Member mb = new TSCommon.Object.Member();
            TSCommon.Object.Node sn = new TSCommon.Object.Node();
            TSCommon.Object.Node en = new TSCommon.Object.Node();
            // If the member is not in the shared pool, mb is null, the node lookups are skipped
            // and the member length below becomes 0.
            mb = TSManager.INST.m_CAnlEntity.m_TsTeklaPool.m_TsMembPool[tsMembLoad.BeamId] as TSCommon.Object.Member;
            if (mb != null)
            {
                sn = TSManager.INST.m_CAnlEntity.m_TsTeklaPool.m_TsNodePool[mb.StartNodeID] as TSCommon.Object.Node;
                en = TSManager.INST.m_CAnlEntity.m_TsTeklaPool.m_TsNodePool[mb.EndNodeID] as TSCommon.Object.Node;
            }
            // Straight-line distance between the start and end node positions. For example, nodes
            // at (0,0,0) and (3000,4000,0) give 5000.
            double member_length = (mb != null && sn != null && en != null) ? Math.Sqrt(Math.Pow(sn.Pos.X - en.Pos.X, 2) + Math.Pow(sn.Pos.Y - en.Pos.Y, 2) + Math.Pow(sn.Pos.Z - en.Pos.Z, 2)) : 0.0;
            // Turns Tekla's end distance, which is measured back from the member end, into a
            // distance from the start, rounded to 2 decimals. For example, length 5000 and Tekla
            // EndDistance 1000 give 4000.
            tsMembLoad.EndDistance = Math.Round((member_length - analysisMemberLoad.EndDistance), 2);
            tsMembLoad.EndValue = Math.Round(analysisMemberLoad.EndValue, 2);

            // Keeps the raw, unrounded Tekla values next to the converted ones.
            tsMembLoad.TeklaMemberLoad = new TSCommon.Object.AnalysisDecomposedMemberLoad();
            tsMembLoad.TeklaMemberLoad.CSCode = (TSCommon.Object.AnalysisDecomposedMemberLoad.LoadCoordinateEnum)analysisMemberLoad.CSCode;
            tsMembLoad.TeklaMemberLoad.EndDistance = analysisMemberLoad.EndDistance;
            tsMembLoad.TeklaMemberLoad.EndValue = analysisMemberLoad.EndValue;
            tsMembLoad.TeklaMemberLoad.StartDistance = analysisMemberLoad.StartDistance;
            tsMembLoad.TeklaMemberLoad.StartValue = analysisMemberLoad.StartValue;

            if (tsMembLoad.StartDistance > tsMembLoad.EndDistance)
            {
                double temp = tsMembLoad.StartDistance;
                tsMembLoad.StartDistance = tsMembLoad.EndDistance;
                tsMembLoad.EndDistance = temp;
            }

            // A model load group ID of 0 means the load has no group. The entry is then stored as
            // null under the load's ID, and the group, load type, start distance and start value
            // are not set.
            if (analysisMemberLoad.ModelLoadGroupID.ID != 0)
            {
                // The cast is on the pool entry itself, so the group has to be read into
                // m_TsLoadGroupPool beforehand.
                tsMembLoad.LoadGroup = (TSCommon.Object.LoadGroup)m_TsLoadGroupPool[analysisMemberLoad.ModelLoadGroupID.ID];
                tsMembLoad.LoadType = (int)analysisMemberLoad.AnalysisLoadType;

                tsMembLoad.StartDistance = Math.Round(analysisMemberLoad.StartDistance, 2);
                tsMembLoad.StartValue = Math.Round(analysisMemberLoad.StartValue, 2);
                m_TsMembLoadPool[tsMembLoad.ID] = tsMembLoad;
            }
            else
                m_TsMembLoadPool[tsMembLoad.ID] = null;
        }
        /// <summary>
        /// Copies the force vector into a TSCommon vector component by component, whether or not
        /// the load has a group.
        /// </summary>
        public void Read(Tekla.Structures.Analysis.AnalysisDecomposedNodeLoad analysisNodeLoad)
        {
            TSCommon.Object.NodalLoad tsNodeLoad = new TSCommon.Object.NodalLoad();
            tsNodeLoad.ID = analysisNodeLoad.ID.ID;
            tsNodeLoad.NodeId = analysisNodeLoad.ObjectAttachedToID.ID;

            tsNodeLoad.Force = new TSCommon.Geometry3d.Vector();
            tsNodeLoad.Force.X = analysisNodeLoad.F.X;
            tsNodeLoad.Force.Y = analysisNodeLoad.F.Y;
            tsNodeLoad.Force.Z = analysisNodeLoad.F.Z;

            // Same rule as for member loads: with no group (ID 0) the ID maps to null, and the
            // moment is copied only when a group exists.
            if (analysisNodeLoad.ModelLoadGroupID.ID != 0)
            {
                tsNodeLoad.LoadGroup = (TSCommon.Object.LoadGroup)m_TsLoadGroupPool[analysisNodeLoad.ModelLoadGroupID.ID];
                tsNodeLoad.Moment = new TSCommon.Geometry3d.Vector();
                tsNodeLoad.Moment.X = analysisNodeLoad.M.X;
                tsNodeLoad.Moment.Y = analysisNodeLoad.M.Y;
                tsNodeLoad.Moment.Z = analysisNodeLoad.M.Z;

                m_TsNodalLoadPool[tsNodeLoad.ID] = tsNodeLoad;
            }
            else
                m_TsNodalLoadPool[tsNodeLoad.ID] = null;
        }

        /// <summary>
        /// Scans the load group pool in order and returns the first group whose ID matches, or null
        /// if none matches.
        /// </summary>
        public TSCommon.Object.LoadGroup GetLoadGroupById(AnalysisDecomposedNodeLoad analysisNodeLoad, int id)
        {
            TSCommon.Object.LoadGroup result = null;

            foreach (TSCommon.Object.LoadGroup loadgroup in m_TsLoadGroupPool)
            {
                if (loadgroup.ID == id)
                {
                    result = loadgroup;
                    break;
                }
            }
                        

            return result;
        }
        /// <summary>
        /// Scans the node pool of the shared analysis entity for the first node with the given ID
        /// and returns null if none has it.
        /// </summary>
        public TSCommon.Object.Node GetNodeByModelId(int id)
        {
            TSCommon.Object.Node result = null;

            foreach (TSCommon.Object.Node node in TSManager.INST.m_CAnlEntity.m_TsTeklaPool.m_TsNodePool.Values)
            {
                if (node.ID == id)
                {
                    result = node;
                    break;
                }
            }

            return result;
        }



        /// <summary>
        /// Copies the magnitudes and the corner positions in their source order into the area
        /// load's lists. The load group is kept only as an ID, not as a resolved object, so this
        /// overload does not depend on load groups having been read first.
        /// </summary>
        public void Read(AnalysisDecomposedAreaLoad analysisAreaLoad)
        {
            TSCommon.Object.AreaLoad tsAreaLoad = new TSCommon.Object.AreaLoad();
            tsAreaLoad.Direction = (TSCommon.Object.AnalysisDecomposedLoadDirectionEnum)analysisAreaLoad.Direction;
            foreach (double val in analysisAreaLoad.Magnitudes)
            {
                tsAreaLoad.Magnitudes.Add(val);
            }   
            foreach (Tekla.Structures.Geometry3d.Point val in analysisAreaLoad.Positions)
            {
                TSCommon.Geometry3d.Point point = new TSCommon.Geometry3d.Point();
                point.X = val.X;
                point.Y = val.Y;
                point.Z = val.Z;
                tsAreaLoad.Positions.Add(point);
            }

            tsAreaLoad.ID = analysisAreaLoad.ID.ID;
            tsAreaLoad.PlateID = analysisAreaLoad.ObjectAttachedToID.ID;
            tsAreaLoad.LoadGroupID = analysisAreaLoad.ModelLoadGroupID.ID;

            // Unlike member and nodal loads, area loads are stored even when their load group ID
            // is 0.
            m_TsAreaLoadPool[tsAreaLoad.ID] = tsAreaLoad;
        }

        #endregion Load UploadProperties
    }
}
