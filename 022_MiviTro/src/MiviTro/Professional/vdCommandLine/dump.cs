/*
 * Provides a StartUp flag whose getter always returns true and whose setter ignores the value.
 */
namespace MiviTro.Professional.vdCommandLine
{
    public static class Dump
    {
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
