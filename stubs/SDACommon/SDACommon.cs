// Stand-in for the macro IDE's adapter library (SDACommon): the IDE interface the host's macro
// manager holds, its event delegates and the remotable event relay.
using System;

namespace SDACommon
{
    public delegate void BuildStartedEventHandler();
    public delegate void BuildFinishedEventHandler(bool success);
    public delegate void DebugStartingEventHandler();
    public delegate void DebugStoppedEventHandler();
    public delegate void IDEClosedEventHandler();

    public interface ISharpDeveopIDE
    {
        bool Visible { get; set; }
        bool IsDirty { get; }
        bool IsDebugging { get; }
        void SaveAll();
        event BuildStartedEventHandler BuildStarted;
        event BuildFinishedEventHandler BuildFinished;
        event DebugStartingEventHandler DebugStarting;
        event DebugStoppedEventHandler DebugStopped;
        event IDEClosedEventHandler IDEClosed;
    }

    /// <summary>Relays the IDE's events across the remoting boundary: each method raises its event.</summary>
    public class SharpDevelopIDEEventWrapper : MarshalByRefObject
    {
        public event BuildStartedEventHandler BuildStarted;
        public event BuildFinishedEventHandler BuildFinished;
        public event DebugStartingEventHandler DebugStarting;
        public event DebugStoppedEventHandler DebugStopped;
        public event IDEClosedEventHandler IDEClosed;

        public void StartBuild() { BuildStarted?.Invoke(); }
        public void EndBuild(bool success) { BuildFinished?.Invoke(success); }
        public void StartDebug() { DebugStarting?.Invoke(); }
        public void StopDebug() { DebugStopped?.Invoke(); }
        public void CloseIDE() { IDEClosed?.Invoke(); }
    }
}
