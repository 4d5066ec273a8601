// Stand-in for the macro IDE's adapter library (SDACommon): the IDE interface the host's macro
// manager holds, its event delegates, the remotable event relay, and a plain in-process IDE
// (StandInIDE) in place of the IDE program, which is not to be had.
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

        public override object InitializeLifetimeService() { return null; }

        public void StartBuild() { BuildStarted?.Invoke(); }
        public void EndBuild(bool success) { BuildFinished?.Invoke(success); }
        public void StartDebug() { DebugStarting?.Invoke(); }
        public void StopDebug() { DebugStopped?.Invoke(); }
        public void CloseIDE() { IDEClosed?.Invoke(); }
    }

    /// <summary>
    /// A plain IDE in place of the macro IDE program: it keeps its visibility, dirty and debugging
    /// state, counts saves, and raises its events when driven through Build, StartDebugging,
    /// StopDebugging, Edit and Close.
    /// </summary>
    public class StandInIDE : ISharpDeveopIDE
    {
        public bool Visible { get; set; }
        public bool IsDirty { get; private set; }
        public bool IsDebugging { get; private set; }
        public int SaveCount { get; private set; }

        public event BuildStartedEventHandler BuildStarted;
        public event BuildFinishedEventHandler BuildFinished;
        public event DebugStartingEventHandler DebugStarting;
        public event DebugStoppedEventHandler DebugStopped;
        public event IDEClosedEventHandler IDEClosed;

        public void SaveAll() { IsDirty = false; SaveCount++; }
        public void Edit() { IsDirty = true; }

        public void Build(bool success)
        {
            BuildStarted?.Invoke();
            BuildFinished?.Invoke(success);
        }

        public void StartDebugging() { IsDebugging = true; DebugStarting?.Invoke(); }
        public void StopDebugging() { IsDebugging = false; DebugStopped?.Invoke(); }
        public void Close() { Visible = false; IDEClosed?.Invoke(); }
    }
}
