namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Summary description for Material.
	/// </summary>
	public class Material : StdObject
	{
		/// <summary>
		/// All numeric properties start at 0 and the name and type at empty text, so unset values
		/// read as zero.
		/// </summary>
		private string strName;		// Name of Material
		private double dYoungMod;
		private double dPoissons;
		private double dShearMod;
		private double dDensity;
		private double dThermalCoeff;
		private double dDamping;
		public Material()
		{
			strName				= string.Empty;
			dYoungMod			= 0.0;
			dPoissons			= 0.0;
			dShearMod			= 0.0;
			dDensity			= 0.0;
			dThermalCoeff		= 0.0;
			dDamping			= 0.0;
			// These strength fields stay 0 for materials that do not use them.
			dFy = 0;
			dFu = 0;
			dFcu = 0;
			dRy = 0;
			dRt = 0;
			strType = "";
		}
		/// <summary>
		/// 콘크리트(단면)|철근(철근)|강재(강재)
		/// </summary>
		public string strType { get; set; }
		/// <summary>
		/// 철근,강재의 항복강도
		/// </summary>
		public double dFy { get; set; }
		/// <summary>
		/// 철근,강재의 인장강도
		/// </summary>
		public double dFu { get; set; }
		/// <summary>
		/// 항복강도 상세계수
		/// </summary>
		public double dRy { get; set; }
		/// <summary>
		/// 인장강도 상세계수
		/// </summary>
		public double dRt { get; set; }
		/// <summary>
		/// 콘크리트의 강도
		/// </summary>
		public double dFcu { get; set; }
		// Access
		public string Name				{ get { return strName; } set { strName = value; } }
		/// <summary>
		/// Young's modulus.
		/// </summary>
		public double E			{ get { return dYoungMod; } set { dYoungMod = value; } }
		public double Poissons			{ get { return dPoissons; } set { dPoissons = value; } }
		/// <summary>
		/// Shear modulus; kept as a separate value and not derived from E and Poissons here.
		/// </summary>
		public double G				{ get { return dShearMod; } set { dShearMod = value; } }
		public double Density			{ get { return dDensity; } set { dDensity = value; } }
		/// <summary>
		/// Thermal expansion coefficient.
		/// </summary>
		public double Alpha		{ get { return dThermalCoeff; } set { dThermalCoeff = value; } }
		public double Damping			{ get { return dDamping; } set { dDamping = value; } }
	}
}
