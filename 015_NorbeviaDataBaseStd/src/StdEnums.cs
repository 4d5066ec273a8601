namespace Norbevia.DataBase.Std
{
	/// <summary>
	/// Pending request on a model object; ResetAction sets it back to None.
	/// </summary>
	public enum EAction
	{
		None,
		Add
	}

	/// <summary>
	/// Kind of boundary condition at a node.
	/// </summary>
	public enum EBCType
	{
		Fixed,
		Pinned
	}

	/// <summary>
	/// Constraint of one translation or rotation of a boundary condition. The files name no
	/// member; every constraint starts at the default value 0.
	/// </summary>
	public enum EBCTranslationRotation
	{
	}

	public enum ELineLoadType
	{
		Uniform
	}

	public enum ELoadType
	{
		Dead
	}

	public enum EMaterialType
	{
		Undefined,
		Concrete
	}

	public enum EMemberType
	{
		None,
		Beam,
		Column,
		Brace,
		Footing
	}

	/// <summary>
	/// Leg configuration of a double angle: short or long legs back to back.
	/// </summary>
	public enum ELegs
	{
		None,
		SLBB,
		LLBB
	}

	/// <summary>
	/// Profile shape of a section. DisplayProfileShapes lists them in this order.
	/// </summary>
	public enum EProfileShape
	{
		Undefined,
		Angle,
		Angle_Double,
		B,
		Castellated,
		Cellular,
		Channel,
		Channel_MC,
		Circular,
		Double_Tee,
		HP,
		HSS_Rect,
		HSS_Round,
		I,
		Invert_Tee,
		JO,
		Joist_DLH,
		Joist_K_Angle,
		Joist_K_Bar,
		Joist_LH,
		M,
		MT,
		Pipe,
		Plate,
		Rectangular,
		RoundBar,
		S,
		ST,
		Square,
		Tee,
		Trapezoidal,
		Tube,
		UB,
		UBT,
		UC,
		UCT,
		UP,
		W,
		WT,
		WW
	}
}
