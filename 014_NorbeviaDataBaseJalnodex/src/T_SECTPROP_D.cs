/*
 * A value type bundling 26 double section properties, with Initial to zero them on an existing
 * value and a copy constructor.
 */
namespace Norbevia.DataBase.Jalnodex
{
    public struct T_SECTPROP_D
    {
        public double m_dArea;
        public double m_dAsy;
        public double m_dAsz;
        public double m_dIxx;
        public double m_dIyy;
        public double m_dIzz;
        public double m_dCyp;
        public double m_dCym;
        public double m_dCzp;
        public double m_dCzm;

        public double m_dQyb;
        public double m_dQzb;
        public double m_dPeri_O;
        public double m_dPeri_I;
        public double m_dCent_y;
        public double m_dCent_z;

        public double m_dy1;
        public double m_dz1;
        public double m_dy2;
        public double m_dz2;
        public double m_dy3;
        public double m_dz3;
        public double m_dy4;
        public double m_dz4;

        public double m_dZyy;
        public double m_dZzz;

        public void Initial()
        {
            // Sets all 26 fields to 0.0, the same state a default struct already has, so this
            // matters only for a value that has been filled.
            m_dArea = 0.0;
            m_dAsy = 0.0;
            m_dAsz = 0.0;
            m_dIxx = 0.0;
            m_dIyy = 0.0;
            m_dIzz = 0.0;
            m_dCyp = 0.0;
            m_dCym = 0.0;
            m_dCzp = 0.0;
            m_dCzm = 0.0;
            m_dQyb = 0.0;
            m_dQzb = 0.0;
            m_dPeri_O = 0.0;
            m_dPeri_I = 0.0;
            m_dCent_y = 0.0;
            m_dCent_z = 0.0;

            m_dy1 = 0.0;
            m_dz1 = 0.0;
            m_dy2 = 0.0;
            m_dz2 = 0.0;
            m_dy3 = 0.0;
            m_dz3 = 0.0;
            m_dy4 = 0.0;
            m_dz4 = 0.0;

            m_dZyy = 0.0;
            m_dZzz = 0.0;
        }
        public T_SECTPROP_D(T_SECTPROP_D data)
        {
            // Copies all 26 fields one by one; because every field is a double, plain struct
            // assignment gives the same copy. Any new field must be added here and in Initial too,
            // or these two methods leave it behind.
            m_dArea = data.m_dArea;
            m_dAsy = data.m_dAsy;
            m_dAsz = data.m_dAsz;
            m_dIxx = data.m_dIxx;
            m_dIyy = data.m_dIyy;
            m_dIzz = data.m_dIzz;
            m_dCyp = data.m_dCyp;
            m_dCym = data.m_dCym;
            m_dCzp = data.m_dCzp;
            m_dCzm = data.m_dCzm;
            m_dQyb = data.m_dQyb;
            m_dQzb = data.m_dQzb;
            m_dPeri_O = data.m_dPeri_O;
            m_dPeri_I = data.m_dPeri_I;
            m_dCent_y = data.m_dCent_y;
            m_dCent_z = data.m_dCent_z;

            m_dy1 = data.m_dy1;
            m_dz1 = data.m_dz1;
            m_dy2 = data.m_dy2;
            m_dz2 = data.m_dz2;
            m_dy3 = data.m_dy3;
            m_dz3 = data.m_dz3;
            m_dy4 = data.m_dy4;
            m_dz4 = data.m_dz4;

            m_dZyy = data.m_dZyy;
            m_dZzz = data.m_dZzz;
        }
    }
}
