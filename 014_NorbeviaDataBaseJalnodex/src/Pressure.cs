/*
 * A pressure-load record for one element, holding command, type, load-type and direction strings,
 * an edge number, a projection flag, a vector, four pressure values plus dPU, and a group name.
 */
namespace Norbevia.DataBase.Jalnodex
{
    public class Pressure : IJalnodexObject
    {
        public int nElemK;

        public string strCmd;
        public string strEtyp;
        public string strLType;
        public string strDir;
        public int nEdge;
        public bool bProj;

        public double dVx;
        public double dVy;
        public double dVz;
        public double dPU;
        public double dP1;
        public double dP2;
        public double dP3;
        public double dP4;

        public int m_nID;
        public string strGroup;

        public Pressure(Pressure src)
        {
            nElemK = src.nElemK;

            strCmd = src.strCmd;
            strEtyp = src.strEtyp;
            strLType = src.strLType;
            strDir = src.strDir;
            nEdge = src.nEdge;
            bProj = src.bProj;

            dVx = src.dVx;
            dVy = src.dVy;
            dVz = src.dVz;
            dPU = src.dPU;
            dP1 = src.dP1;
            dP2 = src.dP2;
            dP3 = src.dP3;
            dP4 = src.dP4;

            strGroup = src.strGroup;
            m_nID = src.ID;

            Status = src.Status;
        }

        public Pressure()
        {
            // Defaults are element -1, empty strings, all eight numeric values at 0.0, edge 0, no
            // projection and status Original.
            nElemK = -1;
            strCmd = "";
            strEtyp = "";
            strLType = "";
            strDir = "";
            nEdge = 0;
            bProj = false;

            dVx = 0.0;
            dVy = 0.0;
            dVz = 0.0;
            dPU = 0.0;
            dP1 = 0.0;
            dP2 = 0.0;
            dP3 = 0.0;
            dP4 = 0.0;
            m_nID = 0;
            strGroup = "";

            Status = MemberStatus.Original;
        }
    }
}
