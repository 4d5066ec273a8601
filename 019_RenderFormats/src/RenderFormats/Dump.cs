/*
 * Exposes a static flag that always reads true.
 */
namespace RenderFormats
{
    using MiviTro.Serialize;
	using MiviTro.Geometry;
	using MiviTro.Generics;
	
    public static class Dump 
    {
		public static bool StartUp
		{
			get
			{
				return true;
			}
			// Assigned values are discarded, so later reads still return true.
			set { }
		}
    }
}
