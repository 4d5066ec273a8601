/*
 * Keeps nine separate TSPool containers of structural model data: members, plates, nodes, frame
 * releases, constraints, rigid links, beam offsets, sections and materials. The constructor
 * creates every pool, so none of them is null once a DBPool exists. Clear empties each pool in
 * place and does not replace it, so code holding one of these pool objects keeps the same
 * instance.
 */
using System;

using TSCommon.TSBasePool;

using Tekla.Structures.Model;
using Tekla.Structures;
using Tekla.Structures.Model.UI;
using Tekla.Structures.Geometry3d;

using TSCommon;
    using POINT = TSCommon.Geometry3d.Point;

using TSCommon.Object;

namespace TS2017.ModelManager
{
    public class DBPool
    {
        #region Fields
        public TSPool m_TsMembPool = null;
        public TSPool m_TsPlatePool = null;
        public TSPool m_TsNodePool = null;

        public TSPool m_TsFrameRlsPool = null;
        public TSPool m_TsConstraintPool = null;
        public TSPool m_TsRigidLinkPool = null;
        public TSPool m_TsBeamOffPool = null;

        public TSPool m_TSSect = null;
        public TSPool m_TSMat = null;

        #endregion Fields
        #region Constructors
        public DBPool()
        {
            m_TsMembPool = new TSPool();
            m_TsPlatePool = new TSPool();
            m_TsNodePool = new TSPool();

            m_TsFrameRlsPool = new TSPool();
            m_TsConstraintPool = new TSPool();
            m_TsRigidLinkPool = new TSPool();
            m_TsBeamOffPool = new TSPool();

            m_TSSect = new TSPool();
            m_TSMat = new TSPool();
        }
        #endregion Constructors
        #region Properties
        #endregion Properties
        #region Methods

        /// <summary>
        /// Calls Clear on all nine pools in turn; the pool objects themselves are kept and can be
        /// filled again.
        /// </summary>
        public void Clear()
        {
            m_TsMembPool.Clear();
            m_TsPlatePool.Clear();
            m_TsNodePool.Clear();

            m_TsFrameRlsPool.Clear();
            m_TsConstraintPool.Clear();
            m_TsRigidLinkPool.Clear();
            m_TsBeamOffPool.Clear();

            m_TSSect.Clear();
            m_TSMat.Clear();
        }
        #endregion Methoss
    }
}
