namespace Norbevia.DataBase.Std
{
    /// <summary>
    /// Boundary condition class
    /// </summary>
    public class BoundaryCondition : StdObject
    {
        private double m_dXRotaSpring;
        private double m_dXTransSpring;
        private double m_dYRotaSpring;
        private double m_dYTransSpring;
        private double m_dZRotaSpring;
        private double m_dZTransSpring;
        private EBCType m_eType;
        private EBCTranslationRotation m_eXRotation;
        private EBCTranslationRotation m_eXTranslation;
        private EBCTranslationRotation m_eYRotation;
        private EBCTranslationRotation m_eYTranslation;
        private EBCTranslationRotation m_eZRotation;
        private EBCTranslationRotation m_eZTranslation;
        private long m_lNodeID;

        /// <summary>
        /// Constructor
        /// </summary>
        public BoundaryCondition()
        {
            // A new condition is fixed at node 0. Every spring modulus starts at 0 and every
            // constraint starts at its enum's default value.
            m_eType = EBCType.Fixed;
            m_lNodeID = 0;
        }

        /// <summary>
        /// Copy constructor
        /// </summary>
        /// <param name="oBoundaryCondition">Data to copy from</param>
        public BoundaryCondition(BoundaryCondition oBoundaryCondition)
        {
            // The fields are copied one by one, so any field added to this class must also be
            // added here.
            m_lID = oBoundaryCondition.m_lID;
            m_eAction = oBoundaryCondition.m_eAction;
            m_eType = oBoundaryCondition.m_eType;
            m_lNodeID = oBoundaryCondition.m_lNodeID;
            m_eXTranslation = oBoundaryCondition.m_eXTranslation;
            m_eYTranslation = oBoundaryCondition.m_eYTranslation;
            m_eZTranslation = oBoundaryCondition.m_eZTranslation;
            m_dXTransSpring = oBoundaryCondition.m_dXTransSpring;
            m_dYTransSpring = oBoundaryCondition.m_dYTransSpring;
            m_dZTransSpring = oBoundaryCondition.m_dZTransSpring;
            m_eXRotation = oBoundaryCondition.m_eXRotation;
            m_eYRotation = oBoundaryCondition.m_eYRotation;
            m_eZRotation = oBoundaryCondition.m_eZRotation;
            m_dXRotaSpring = oBoundaryCondition.m_dXRotaSpring;
            m_dYRotaSpring = oBoundaryCondition.m_dYRotaSpring;
            m_dZRotaSpring = oBoundaryCondition.m_dZRotaSpring;
        }

        /// <summary>
        /// Constructor for generic boundary conditions
        /// </summary>
        /// <param name="lBoundCondID">Boundary condition ID</param>
        /// <param name="eType">Fixed/Pinned</param>
        /// <param name="lNodeID">Node number on which to apply boundary condition</param>
        public BoundaryCondition(long lBoundCondID, EBCType eType, long lNodeID)
        {
            // Constraints and springs keep their default values. Set them through the properties
            // after construction.
            m_lID = lBoundCondID;
            m_eType = eType;
            m_lNodeID = lNodeID;
        }

        /// <summary>
        /// Node ID associated with the boundary condition
        /// </summary>
        public long Node
        {
            get { return m_lNodeID; }
            set { m_lNodeID = value; }
        }

        /// <summary>
        /// Type of BC
        /// </summary>
        public EBCType Type
        {
            get { return m_eType; }
            set { m_eType = value; }
        }

        /// <summary>
        /// X-axis rotation constraint
        /// </summary>
        public EBCTranslationRotation XRotation
        {
            get { return m_eXRotation; }
            set { m_eXRotation = value; }
        }

        /// <summary>
        /// X-axis rotation spring modulus parameter
        /// </summary>
        public double XRotationSpringModulus
        {
            get { return m_dXRotaSpring; }
            set { m_dXRotaSpring = value; }
        }

        /// <summary>
        /// X-axis translation constraint
        /// </summary>
        public EBCTranslationRotation XTranslation
        {
            get { return m_eXTranslation; }
            set { m_eXTranslation = value; }
        }

        /// <summary>
        /// X-axis translation spring modulus parameter
        /// </summary>
        public double XTranslationSpringModulus
        {
            get { return m_dXTransSpring; }
            set { m_dXTransSpring = value; }
        }

        /// <summary>
        /// Y-axis rotation constraint
        /// </summary>
        public EBCTranslationRotation YRotation
        {
            get { return m_eYRotation; }
            set { m_eYRotation = value; }
        }

        /// <summary>
        /// Y-axis rotation spring modulus parameter
        /// </summary>
        public double YRotationSpringModulus
        {
            get { return m_dYRotaSpring; }
            set { m_dYRotaSpring = value; }
        }

        /// <summary>
        /// Y-axis translation constraint
        /// </summary>
        public EBCTranslationRotation YTranslation
        {
            get { return m_eYTranslation; }
            set { m_eYTranslation = value; }
        }

        /// <summary>
        /// Y-axis translation spring modulus parameter
        /// </summary>
        public double YTranslationSpringModulus
        {
            get { return m_dYTransSpring; }
            set { m_dYTransSpring = value; }
        }

        /// <summary>
        /// Z-axis rotation constraint
        /// </summary>
        public EBCTranslationRotation ZRotation
        {
            get { return m_eZRotation; }
            set { m_eZRotation = value; }
        }

        /// <summary>
        /// Z-axis rotation spring modulus parameter
        /// </summary>
        public double ZRotationSpringModulus
        {
            get { return m_dZRotaSpring; }
            set { m_dZRotaSpring = value; }
        }

        /// <summary>
        /// Z-axis translation constraint
        /// </summary>
        public EBCTranslationRotation ZTranslation
        {
            get { return m_eZTranslation; }
            set { m_eZTranslation = value; }
        }

        /// <summary>
        /// Z-axis translation spring modulus parameter
        /// </summary>
        public double ZTranslationSpringModulus
        {
            get { return m_dZTransSpring; }
            set { m_dZTransSpring = value; }
        }
    }
}
