// Stand-in for the native module (global functions) that EncryptWrapper calls to handle the
// product's encrypted files. That native code is not in the project and reads data the product
// hides, so this stand-in does nothing: it opens, reads and decodes nothing.
namespace GenExpt
{
    public static class Module1
    {
        /// <summary>Closing a file handle: nothing was opened here, so there is nothing to close.</summary>
        public static void EnFile_Close(int nFileHandle)
        {
        }
    }
}
