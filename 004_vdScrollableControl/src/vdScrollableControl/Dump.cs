using MiviTro.Professional.vdObjects;
using MiviTro.Geometry;
using MiviTro.Serialize;
using MiviTro.Actions;
using MiviTro.Professional.vdFigures;
using MiviTro.Render;

using System.Security.Permissions;



using System.Security;

namespace vdScrollableControl
{
    public static class Dump
    {

		/// <summary>
		/// Always reads true; assignments are accepted but discarded, so callers cannot switch it
		/// off.
		/// </summary>
		public static bool StartUp
		{
			get
			{
				return true;
			}
			set
			{
			}
		}
	}
	
}
