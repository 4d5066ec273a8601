/*
 * Holds one cross-section record: four descriptive strings and an array of ten size values. The
 * copy constructor and SetData each give the struct its own new array, so the result does not
 * share sizes with its source.
 */
namespace DataBaseXml
{
	/// <summary>
	/// 截面数据
	/// </summary>
    public struct SectionData
    {
		/// <summary>
		/// 截面类型(STEEL/COMPOSITE/PSC/RC/SRC/SC/SPECIAL/VALUE/TAPERED/USER)
		/// </summary>
		public string sSectType;
		/// <summary>
		/// 外形形状(I/MONO/BOX/T/L/L_L/2C/2L_LLBB/Pipe/annular/U/CIR/SR/RH/RHR/RHO/DBH/EI/DI/TI/LI/L_I/L_L-I/2C-I/2L-I/2L-I_LL/2L-I_BB/PS-I/2SC/LI/2LI)
		/// </summary>
		public string sShape;
		/// <summary>
		/// 编码名
		/// </summary>
		public string sCodeName;
		/// <summary>
		/// 数据库名
		/// </summary>
		public string sSectName;
		/// <summary>
		/// 外形数据
		/// </summary>
		public double[] dSizeList;
        /// <summary>
        /// 复制构造
        /// </summary>
        /// <param name="data"></param>
        public SectionData(SectionData data)
        {
            sSectType = data.sSectType;
            sShape = data.sShape;
            sCodeName = data.sCodeName;
            sSectName = data.sSectName;
            // Exactly ten sizes are copied, so the source array must hold at least ten entries or
            // IndexOutOfRangeException is thrown.
            dSizeList = new double[10];
            for (int i = 0; i < 10; i++)
            {
                dSizeList[i] = data.dSizeList[i];
            }
        }
		/// <summary>
		/// 初始化
		/// </summary>
        public void Initial()
        {
            sSectType = string.Empty;
            sShape = string.Empty;
            sCodeName = string.Empty;
            sSectName = string.Empty;
            // A default SectionData has a null array; Initial allocates a fresh array of ten
            // zeros.
            dSizeList = new double[10];
            for (int i = 0; i < 10; i++)
            {
                dSizeList[i] = 0.0;
            }
        }
		/// <summary>
		/// 数据设置
		/// </summary>
		/// <param name="sSectType"></param>
		/// <param name="sShape"></param>
		/// <param name="sCodeName"></param>
		/// <param name="sSectName"></param>
		/// <param name="dSizeList"></param>
        public void SetData(string sSectType, string sShape, string sCodeName,string sSectName, double[] dSizeList)
        {
            // Initial supplies a new array before the copy, so later changes to the caller's array
            // do not reach this struct; entries beyond the tenth are ignored.
            Initial();
            this.sSectType = sSectType;
            this.sShape = sShape;
            this.sCodeName = sCodeName;
            this.sSectName = sSectName;
            for (int i = 0; i < 10; i++)
            {
                this.dSizeList[i] = dSizeList[i];
            }
        }
    }
}
