/*
 * Holds the force and length unit names of a model, defaulting to "N" and "m".
 */
namespace Norbevia.DataBase.Jalnodex
{
	public class Unit : IJalnodexObject
	{
		public string strForce;
		public string strLength;		

		public Unit ()
		{
			strForce    = "N";
			strLength   = "m";			
		}

		public Unit (string strForce, string strLength)
		{
			this.strForce   = strForce;
			this.strLength  = strLength;			
		}
    } // end of class
} // end of namespace
