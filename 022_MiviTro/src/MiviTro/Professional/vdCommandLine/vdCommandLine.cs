using System;
using System.Runtime.InteropServices;

namespace MiviTro.Professional.vdCommandLine
{
    #region Public Delegates

    /// <summary>
    /// Handles the event when the user enter a user specific text within the vdCommandLine
    /// </summary>
    /// <remarks>Use vdCommandLine.UserTextEnterPressedEvent to register the event.</remarks>
    [ComVisible(false)]
    public delegate void UserTextEnterPressedEventHandler(Object sender, UserTextEnterPressedEventArgs e);

    /// <summary>
    /// Handles the event when a command is executed
    /// </summary>
    /// <remarks>Use vdCommandLine.CommandExecuteEvent to register the event.</remarks>
    [ComVisible(false)]
    public delegate void CommandExecuteEventHandler(string commandname, bool isDefaultImplemented, ref bool success);

	#endregion

	#region Public Interfaces

	/// <summary>
	///Notify when a command line command is going to execute, setting the IsDefaultimplemented to false the command is going to execute the users code otherwise will execute the mivitro code
	/// </summary>
    [Guid("1365AE6B-74C0-46a0-A0B7-34094AB67B04")]
    [ComVisible(true)]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface IvdCommandLineEvents
    {
        /// <summary>
        /// A COM client sets success to report whether it handled the command.
        /// </summary>
        [DispId(1)]
        void CommandExecute(string commandname, bool isDefaultImplemented, ref bool success);
    }

    /// <summary>
    /// User interface methods and interfaces available publicly.
    /// </summary>
    [Guid("6F010376-3C93-48ec-B02E-4F91668631A4")]
    [ComVisible(true)]
    public interface IvdCommandLine
    {
        /// <summary>
        /// The DispIds are part of the COM contract seen by late-bound clients. Changing or reusing
        /// them breaks existing callers.
        /// </summary>
        [DispId(1)]
        void SelectDocument([MarshalAs(UnmanagedType.IDispatch)]object Document);
        [DispId(2)]
        void UnLoadCommands();
        [DispId(3)]
        bool LoadCommands(string path, string filename);
        [DispId(4)]
        void PostExecuteCommand(string command);
        [DispId(5)]
        void ExecuteCommand(string command);
        [DispId(6)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetSelectedDocument();
        [DispId(7)]
        void ProcessKeyDownMessage(int KeyCode);
    }

    #endregion

    #region Public Classes

    /// <summary>
    /// EventArgs for information of the UserTextEnterPressed.
    /// </summary>
    [ComVisible(true)]
    public class UserTextEnterPressedEventArgs : System.EventArgs
    {
        private string mUsertText;
        /// <summary>
        /// Set or get the specific user text.
        /// </summary>
        public string UsertText
        {
            set { mUsertText = value; }
            get { return mUsertText; }
        }
    }

    #endregion

}
