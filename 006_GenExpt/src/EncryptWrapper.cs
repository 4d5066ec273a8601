/*
 * Exposes one shared instance whose methods take an integer file handle, and forwards closing a
 * handle to Module1.EnFile_Close.
 */
namespace GenExpt;

public class EncryptWrapper
{
    /// <summary>
    /// Created once when the type initializes, so Instance always returns this same object.
    /// </summary>
    private static readonly EncryptWrapper m_instance = new EncryptWrapper();

    /// <summary>
    /// Being private, this is reachable only inside the class, and any call throws
    /// InvalidOperationException.
    /// </summary>
    EncryptWrapper(EncryptWrapper A_0) =>
        throw new System.InvalidOperationException("singleton cannot be copy-constructed");

    private EncryptWrapper() { }

    public static EncryptWrapper Instance => EncryptWrapper.m_instance;

    public void FileClose(int nFileHandle) => Module1.EnFile_Close(nFileHandle);

    /// <summary>
    /// Returns 0 for any arguments and leaves pszBuffer unchanged.
    /// </summary>
    public int FileReadLine(int nFileHandle, byte[] pszBuffer, int nBufferSize) => 0;

    public System.Text.StringBuilder EnFileReadToEnd(int nFileHandle)
    {
        // The builder is returned with nothing appended, so callers get empty text.
        System.Text.StringBuilder stringBuilder = new System.Text.StringBuilder();
        byte[] pszBuffer1 = new byte[256 /*0x0100*/];
    
        return stringBuilder;
    }

}
