/*
 * Builds Jalnodex data objects through one shared instance. Each Create method forwards its
 * arguments to the matching constructor and returns the new object without storing it anywhere.
 * Callers reach the instance through INST, because the constructor is private. Several methods fix
 * the ID at creation: new nodes, materials, sections and thicknesses start with ID 0. The Material
 * and Thickness copy methods reset the copy's ID to 0, while the Section copy method resets it to
 * -1.
 */
using Norbevia.DataBase.Jalnodex;

namespace norbevia.convert.jalnodex
{
    public class NorbeviaDataCreator
    {
        /// <summary>
        /// Creates the instance on the first read, when the field is still null, and returns that
        /// same object on every later read.
        /// </summary>
        public static NorbeviaDataCreator INST
        {
            get
            {
                if (instance == null)
                {
                    instance = new NorbeviaDataCreator();
                }
                return instance;
            }
        }

        /// <summary>
        /// Stays null until INST is first read.
        /// </summary>
        private static NorbeviaDataCreator instance;
        /// <summary>
        /// Private, so INST is the only way to obtain an instance.
        /// </summary>
        private NorbeviaDataCreator()
        {

        }



        #region BeamLoad
        /// <summary>
        /// Forwards every argument unchanged and in the same order, including the four distance and
        /// value pairs.
        /// </summary>
        public BeamLoad CreateBeamLoad(int nElemK, string strCmd, LoadType nType, string strDir, bool bProj, double dDist1, double dVal1, double dDist2, double dVal2, double dDist3, double dVal3, double dDist4, double dVal4, string strDesc, string strGroup)
        {
            return new BeamLoad(nElemK, strCmd, nType, strDir, bProj, dDist1, dVal1, dDist2, dVal2, dDist3, dVal3, dDist4, dVal4, strDesc, strGroup);
        }
        #endregion BeamLoad


        #region ConLoad
        public ConLoad CreateConLoad(int nNodeK, double dFx, double dFy, double dFz, double dMx, double dMy, double dMz, string strGroup)
        {
            return new ConLoad(nNodeK, dFx, dFy, dFz, dMx, dMy, dMz, strGroup);
        }
        #endregion ConLoad


        #region Constraint
        /// <summary>
        /// Two forms: one takes the constraint as a flag string, the other as six separate int
        /// values; both go straight to the matching constructor.
        /// </summary>
        public Constraint CreateConstraint(int nNodeK, string ConstFlag, string strGroup)
        {
            return new Constraint(nNodeK, ConstFlag, strGroup);
        }
        public Constraint CreateConstraint(int nNodeK, int nDx, int nDy, int nDz, int nRx, int nRy, int nRz, string strGroup)
        {
            return new Constraint(nNodeK, nDx, nDy, nDz, nRx, nRy, nRz, strGroup);
        }
        #endregion Constraint


        #region Element
        /// <summary>
        /// The ID is the last parameter here but the first constructor argument. This overload
        /// builds the two-node form with an angle.
        /// </summary>
        public Element CreateElement(ElementType elementType, int matlId, int proId, int nodeId1, int nodeId2, double angle, int Id)
        {
            return new Element(Id, elementType, matlId, proId, nodeId1, nodeId2, angle);
        }
        /// <summary>
        /// Four-node form with iSub and iWallMembID. Id again moves from the last parameter to the
        /// first constructor argument.
        /// </summary>
        public Element CreateElement(ElementType elementType, int matlId, int proId, int nodeId1, int nodeId2, int nodeId3, int nodeId4, int iSub, int iWallMembID, int Id)
        {
            return new Element(Id, elementType, matlId, proId, nodeId1, nodeId2, nodeId3, nodeId4, iSub, iWallMembID);
        }
        /// <summary>
        /// Takes the ID first and passes 0 for the material ID, property ID, iSub and iWallMembID.
        /// The four-node constructor takes no angle, so the object initializer sets angle after it
        /// runs.
        /// </summary>
        public Element CreateElement(int id, ElementType elementType, int nodeId1, int nodeId2, int nodeId3, int nodeId4, double angle)
        {
            return new Element(id, elementType, 0, 0, nodeId1, nodeId2, nodeId3, nodeId4, 0, 0) { angle = angle };
        }
        #endregion Element


        #region Offset
        public Offset CreateOffset(int id, double dx, double dy)
        {
            return new Offset(id, dx, dy);
        }
        /// <summary>
        /// Takes two x, y, z triples instead of the single dx, dy pair of the overload above.
        /// </summary>
        public Offset CreateOffset(int id, double dx1, double dy1, double dz1, double dx2, double dy2, double dz2)
        {
            return new Offset(id, dx1, dy1, dz1, dx2, dy2, dz2);
        }
        #endregion Offset


        #region FloorLoad
        /// <summary>
        /// lstKey is passed on by ref, so the FloorLoad constructor can replace the array that the
        /// caller's variable refers to.
        /// </summary>
        public FloorLoad CreateFloorLoad(string strName, int iDist, double dAngle, int iSBeam, double dSbang, double dSbuw, string strDir, bool bProj, string strDesc, string strGroup, ref int[] lstKey)
        {
            return new FloorLoad(strName, iDist, dAngle, iSBeam, dSbang, dSbuw, strDir, bProj, strDesc, strGroup, ref lstKey);
        }
        #endregion FloorLoad


        #region FloorLoadType
        public FloorLoadType CreateFloorLoadType(string strName, string strDesc, string strCase1, double dLoad1, bool bSub1, string strCase2, double dLoad2, bool bSub2, string strCase3, double dLoad3, bool bSub3, string strCase4, double dLoad4, bool bSub4)
        {
            return new FloorLoadType(strName, strDesc, strCase1, dLoad1, bSub1, strCase2, dLoad2, bSub2, strCase3, dLoad3, bSub3, strCase4, dLoad4, bSub4);
        }
        #endregion FloorLoadType



        #region FrameRLS
        public FrameRLS CreateFrameRLS(int iElemK, bool bValue, string strFlagi, double dFxi, double dFyi, double dFzi, double dMxi, double dMyi, double dMzi, string strFlagj, double dFxj, double dFyj, double dFzj, double dMxj, double dMyj, double dMzj, string strGroup)
        {
            return new FrameRLS(iElemK, bValue, strFlagi, dFxi, dFyi, dFzi, dMxi, dMyi, dMzi, strFlagj, dFxj, dFyj, dFzj, dMxj, dMyj, dMzj, strGroup);
        }
        public FrameRLS CreateFrameRLS(int iElemK, bool bValue, double dFxi, double dFyi, double dFzi, double dMxi, double dMyi, double dMzi, double dFxj, double dFyj, double dFzj, double dMxj, double dMyj, double dMzj, string strGroup)
        {
            return new FrameRLS(iElemK, bValue, dFxi, dFyi, dFzi, dMxi, dMyi, dMzi, dFxj, dFyj, dFzj, dMxj, dMyj, dMzj, strGroup);
        }
        #endregion FrameRLS


        #region Material
        public Material CreateMaterial(MaterialType matType, string strName, double dSpheat, double dHeatco,bool bMass, string strDBName, string strCode)
        {
            // The new material always gets ID 0.
            return new Material(0, matType, strName, dSpheat, dHeatco, bMass, strCode, strDBName);
        }
        public Material CreateMaterial(MaterialType matType, string strName, bool bMass,
            double dElast, double dPoisn, double dThermal, double dDen, double r, double s, double dFci)
        {
            return new Material(0, matType, strName, bMass, dElast, dPoisn, dThermal, dDen);
        }
        public Material CreateMaterial(Material matlCode)
        {
            // Uses Material's copy constructor on matlCode, then sets ID to 0 so the copy does not
            // keep the source's ID.
            Material tmp = new Material(matlCode);
            tmp.ID = 0;
            return tmp;
        }
        #endregion Material


        #region Node
        public Node CreateNode(double x, double y, double z)
        {
            // Creates the node with ID 0 at the coordinates as given. Unlike
            // NodeConverter.ImportData, no unit conversion is applied here.
            return new Node(0, x, y, z);
        }
        #endregion Node


        #region Rigidlink
        public Rigidlink CreateRigidlink(int nMainNodeK, int nSubNodeK)
        {
            // Passes only a main node and one sub node. RigidlinkConverter.ImportData instead
            // builds with (0, 0) and fills lstSubNodeK itself.
            return new Rigidlink(nMainNodeK, nSubNodeK);
        }
        #endregion Rigidlink


        #region Section
        public Section CreateSection(SectionType type, string strFlag, string strOffset, bool bSD, string strShape, string strCode, string strName)
        {
            // Section defined by a named shape, code and name, with ID 0.
            return new Section(0, type, strFlag, strOffset, bSD, strShape, strCode, strName);
        }
        public Section CreateSection(SectionType type, string strFlag, string Offtype,
            bool bSD, string strShape, double dSize1, double dSize2, double dSize3, double dSize4, double dSize5)
        {
            // Section defined by five size values, with ID 0.
            return new Section(0, type, strFlag, Offtype, bSD, strShape, dSize1, dSize2, dSize3, dSize4, dSize5);
        }
        public Section CreateSection(Section sectionCode)
        {
            Section tmp = new Section(sectionCode);
            // The copy gets ID -1, whereas the Material and Thickness copies get 0.
            tmp.ID = -1;
            return tmp;
        }
        #endregion Section


        #region Spring
        public Spring CreateSpring(int nNodeK, double dSDx, double dSDy, double dSDz, double dSRx, double dSRy, double dSRz, string strGroup)
        {
            return new Spring(nNodeK, dSDx, dSDy, dSDz, dSRx, dSRy, dSRz, strGroup);
        }
        #endregion Spring


        #region STLDCase
        public STLDCase CreateSTLDCase(string strName, LoadCaseType nType, string strDesc)
        {
            return new STLDCase(strName, nType, strDesc);
        }
        #endregion STLDCase


        #region Story
        public Story CreateStory(string name, double elevation, bool bFLDIAP)
        {
            return new Story(name, elevation, bFLDIAP);
        }
        #endregion Story




        #region Thickness
        public Thickness CreateThickness(string strName, bool bSame, double dThickIn, double dThickOut)
        {
            // Thickness with ID 0 and no offset settings.
            return new Thickness(0, strName, bSame, dThickIn, dThickOut);
        }
        public Thickness CreateThickness(string strName, bool bSame, double dThickIn, double dThickOut, bool bOffset, int offsetType, double offsetValue)
        {
            // The constructor takes no offset fields, so bOFFSET, OffsetType and OffsetValue are
            // set on the built object before it is returned.
            Thickness thickness_ResVal = new Thickness(0, strName, bSame, dThickIn, dThickOut);
            thickness_ResVal.bOFFSET = bOffset;
            thickness_ResVal.OffsetType = offsetType;
            thickness_ResVal.OffsetValue = offsetValue;
            return thickness_ResVal;
        }
        public Thickness CreateThickness(Thickness data)
        {
            Thickness tmp = new Thickness(data);
            // The copy comes from Thickness's copy constructor, with ID reset to 0.
            tmp.ID = 0;
            return tmp;
        }
        #endregion Thickness
    }
}
