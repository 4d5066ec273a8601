/*
 * Relays IDE build, debug and close events to a DesignTime instance, which tracks whether it is
 * the active debug host for a macro project. Each Add method on DesignTimeEventHandlerWrapper
 * builds a two-hop chain: an IDE event calls a handler on a SharpDevelopIDEEventWrapper, whose own
 * event calls the wrapper, which calls the matching DesignTime On method. DesignTime keeps static
 * fields shared by every instance to record which one, if any, is currently debugging. Debug
 * handlers act only when no instance is marked as debugging or this one is the marked owner.
 * ProcessExtraCmds hooks the close and debug events, while build events are attached and detached
 * around macro execution.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Runtime.InteropServices;
using SDACommon;
using System.Windows.Forms;
using System.IO;

/// <summary>
/// Lets a native window handle be passed wherever WinForms expects an IWin32Window.
/// </summary>
internal class WindowWrapper : IWin32Window
{
    private IntPtr _hwnd;

    public WindowWrapper(IntPtr handle)
    {
        _hwnd = handle;
    }

    public virtual IntPtr Handle
    {
        get
        {
            return _hwnd;
        }
    }
}

/// <summary>
/// Marshal-by-reference relay, so the IDE side calls back through a proxy into this DesignTime
/// rather than into a copy of it.
/// </summary>
public class DesignTimeEventHandlerWrapper : MarshalByRefObject
{
    private DesignTime m_dt;
    private SharpDevelopIDEEventWrapper m_sdEventWrapper;

    public DesignTimeEventHandlerWrapper(DesignTime dt)
    {
        m_dt = dt;
        m_sdEventWrapper = new SharpDevelopIDEEventWrapper();
    }

    /// <summary>
    /// A null lease gives the remoted object an unlimited lifetime, so the proxy does not expire
    /// while its events are still subscribed.
    /// </summary>
    public override object InitializeLifetimeService()
    {
        return null;
    }

    public SharpDevelopIDEEventWrapper GetSharpDevelopIDEEventWrapper()
    {
        return m_sdEventWrapper;
    }

    public void BuildStarted()
    {
        m_dt.OnBuildStarted();
    }

    public void BuildFinished([MarshalAs(UnmanagedType.U1)] bool success)
    {
        m_dt.OnBuildFinished(success);
    }

    public void DebugStarting()
    {
        m_dt.OnDebugStarting();
    }

    /// <summary>
    /// The IDE's stopped event is routed to OnDebugStopping.
    /// </summary>
    public void DebugStopped()
    {
        m_dt.OnDebugStopping();
    }

    public void IDEClosed()
    {
        m_dt.OnIDEClosed();
    }

    /// <summary>
    /// The wrapper is subscribed before the IDE is hooked, so an IDE event never reaches a relay
    /// with no listener. Removal builds new delegates that compare equal by target and method, so
    /// they detach the ones added here.
    /// </summary>
    public void AddBuildStartedEvent()
    {
        m_sdEventWrapper.BuildStarted += new BuildStartedEventHandler(this.BuildStarted);
        m_dt.SharpDevelopIDE.BuildStarted += new BuildStartedEventHandler(
            m_sdEventWrapper.StartBuild);
    }

    public void RemoveBuildStartedEvent()
    {
        m_sdEventWrapper.BuildStarted -= new BuildStartedEventHandler(
            this.BuildStarted);
        m_dt.SharpDevelopIDE.BuildStarted -= new BuildStartedEventHandler(
            m_sdEventWrapper.StartBuild);
    }

    public void AddBuildFinishedEvent()
    {
        m_sdEventWrapper.BuildFinished += new BuildFinishedEventHandler(
            this.BuildFinished);
        m_dt.SharpDevelopIDE.BuildFinished += new BuildFinishedEventHandler(
            m_sdEventWrapper.EndBuild);
    }

    public void RemoveBuildFinishedEvent()
    {
        m_sdEventWrapper.BuildFinished -= new BuildFinishedEventHandler(
            this.BuildFinished);
        m_dt.SharpDevelopIDE.BuildFinished -= new BuildFinishedEventHandler(
            m_sdEventWrapper.EndBuild);
    }

    public void AddDebugStartingEvent()
    {
        m_sdEventWrapper.DebugStarting += new DebugStartingEventHandler(
            this.DebugStarting);
        m_dt.SharpDevelopIDE.DebugStarting += new DebugStartingEventHandler(
            m_sdEventWrapper.StartDebug);
    }

    public void RemoveDebugStartingEvent()
    {
        m_sdEventWrapper.DebugStarting -= new DebugStartingEventHandler(
            this.DebugStarting);
        m_dt.SharpDevelopIDE.DebugStarting -= new DebugStartingEventHandler(
            m_sdEventWrapper.StartDebug);
    }

    public void AddDebugStoppedEvent()
    {
        m_sdEventWrapper.DebugStopped += new DebugStoppedEventHandler(
            this.DebugStopped);
        m_dt.SharpDevelopIDE.DebugStopped += new DebugStoppedEventHandler(
            m_sdEventWrapper.StopDebug);
    }

    public void RemoveDebugStoppedEvent()
    {
        m_sdEventWrapper.DebugStopped -= new DebugStoppedEventHandler(
            this.DebugStopped);
        m_dt.SharpDevelopIDE.DebugStopped -= new DebugStoppedEventHandler(
            m_sdEventWrapper.StopDebug);
    }

    /// <summary>
    /// Ends in OnIDEClosed, which drops this instance's IDE reference.
    /// </summary>
    public void AddIDEClosedEvent()
    {
        m_sdEventWrapper.IDEClosed += new IDEClosedEventHandler(this.IDEClosed);
        m_dt.SharpDevelopIDE.IDEClosed += new IDEClosedEventHandler(m_sdEventWrapper.CloseIDE);
    }
}

public partial class DesignTime : IDisposable
{
    private bool m_bUserActionRename;
    private bool m_isDebugHostRegistered;
    /// <summary>
    /// Static, so all DesignTime instances see the same debugging flag and owner.
    /// </summary>
    private static bool s_isInDebuging = false;
    private static DesignTime s_designTimeInDebuging = null;
    /// <summary>
    /// Each instance is removed from this list in ReleaseResources.
    /// </summary>
    private static List<DesignTime> s_listDesignTime = new List<DesignTime>();
    private bool m_isInProgramBuild;
    private bool m_bInAttaching;
    /// <summary>
    /// Set true only in OnDebugStarting, when a step-into or start-debugging request was pending.
    /// </summary>
    private bool m_bAttachSucceeded;
    private bool m_bActiveCommandEventsBeforeDebugStart;
    private bool m_bActiveEventsExceptDebugRelated;
    private String m_macroProjectPath;
    private String m_solutionFilePath;
    private String m_hostDebugUri;
    private bool m_bStepInto;
    private bool m_bStepIntoRetVal;
    private String m_macroNameDebug;
    private String m_currentHostId;
    /// <summary>
    /// Signalled from OnDebugStarting when debugging begins for a step-into or start-debugging
    /// request.
    /// </summary>
    private AutoResetEvent m_autoEvent;
    private bool m_bLastBuildSucceeded;
    private bool m_bStartDebugging;
    /// <summary>
    /// Native module pointer, passed to Methods.SetModuleStatus when the project is saved dirty.
    /// </summary>
    unsafe  private MacroModule* m_module;
    private String m_sourceFolder;
    private String m_macroTemplatePath;
    private ISharpDeveopIDE m_sdIDE;
    private DesignTimeEventHandlerWrapper m_sdIDEEventHandlerWrapper;
    private ProjectInfo m_projectInfo;

    private void Destroy()
    {
        ReleaseResources();
    }

    /// <summary>
    /// Destroy and both Dispose overloads end here. The instance leaves the shared list before the
    /// IDE is disposed, and the references are cleared afterward.
    /// </summary>
    private void ReleaseResources()
    {
        s_listDesignTime.Remove(this);
        DisposeIDE();
        m_sdIDEEventHandlerWrapper = null;
        m_projectInfo = null;
    }

    public void OnDebugStarting()
    {
        Exception exp = null;
        try
        {
            // Cleared first so the attaching state is reset even if the steps below throw.
            m_bInAttaching = false;
            // Another instance owns the debug session, so this one ignores the event.
            if (!s_isInDebuging || s_designTimeInDebuging == this)
            {
                SetCommandEventsBeforeDebugStart(false);

                RegisterAsDebugHost();
                if (m_bStepInto || m_bStartDebugging)
                {
                    // Releases whatever waits on the auto-reset event, then records that the
                    // attach worked.
                    m_autoEvent.Set();
                    m_bAttachSucceeded = true;
                }
            }
        }
        catch (Exception e)
        {
            // The exception is held locally and not rethrown. The pending macro name and step-into
            // flag are cleared so a failed start leaves no step-into pending.
            exp = e;
            m_macroNameDebug = null;
            m_bStepInto = false;
        }
    }

    public void OnDebugStopping()
    {
        // Same ownership guard as OnDebugStarting.
        if (!s_isInDebuging || s_designTimeInDebuging == this)
        {
            if (m_bStepInto)
            {
                m_bStepInto = false;
                // The step-into breakpoint is removed only when a step-into was active, and the
                // flag is cleared first.
                RemoveBreakpointForStepInto();
            }

            UnregisterAsDebugHost();
        }
    }

    public void OnBuildStarted()
    {
    }

    public void OnIDEClosed()
    {
        m_sdIDE = null;
    }

    public void ShowIde([MarshalAs(UnmanagedType.U1)] bool visible)
    {
        // The field is read once so the null check and the assignment use the same reference, even
        // if OnIDEClosed clears the field in between.
        ISharpDeveopIDE sdIDE = m_sdIDE;
        if (sdIDE != null)
            sdIDE.Visible = visible;
    }

    public void UnregisterAsDebugHost()
    {
        m_isDebugHostRegistered = false;

        // Clears the shared owner and flag whichever instance was marked, so other instances can
        // debug again.
        s_designTimeInDebuging = null;
        s_isInDebuging = false;
        SetCommandEventsBeforeDebugStart(true);
    }

    public unsafe void SaveCurrentMacroProject(
        [MarshalAs(UnmanagedType.U1)] bool changeModuleStauts,
        [MarshalAs(UnmanagedType.U1)] bool updateDialog)
    {
        ISharpDeveopIDE sdIDE = m_sdIDE;
        if (sdIDE != null)
        {
            // The native module is marked Modified only when the caller asks and the IDE reports
            // unsaved changes. The dialog refresh additionally requires updateDialog.
            if (changeModuleStauts && sdIDE.IsDirty)
            {
                Methods.SetModuleStatus(m_module, ModuleStatus.Enum.Modified);
                if (updateDialog)
                {
                    Methods.UpdateRevitMacroDialog();
                }
            }
            m_sdIDE.SaveAll();
        }
    }

    public void BeforeMacroExecute()
    {
        // Build events are detached during a macro run only when this instance is the registered
        // debug host.
        if (m_isDebugHostRegistered)
        {
            SetEventsExceptDebugRelated(false);
        }
    }

    public void AfterMacroExecute()
    {
        // Re-attaching is unconditional. SetEventsExceptDebugRelated skips it if the events are
        // already active.
        SetEventsExceptDebugRelated(true);
    }

    public bool UserActionRename
    {
        [param: MarshalAs(UnmanagedType.U1)]
        set
        {
            m_bUserActionRename = value;
        }
    }

    public ISharpDeveopIDE SharpDevelopIDE
    {
        get
        {
            return m_sdIDE;
        }
    }

    public bool IsInDebuging
    {
        [return: MarshalAs(UnmanagedType.U1)]
        get
        {
            // DisposeIDEIfInvalid runs before the IDE reference is read, so the query uses
            // whatever reference remains afterward.
            DisposeIDEIfInvalid(true);
            ISharpDeveopIDE sdIDE = m_sdIDE;
            if (sdIDE != null)
                return sdIDE.IsDebugging;
            return false;
        }
    }

    public bool IsIDEVisible
    {
        [return: MarshalAs(UnmanagedType.U1)]
        get
        {
            bool visible = false;
            ISharpDeveopIDE sdIDE = m_sdIDE;
            if (sdIDE != null)
                visible = sdIDE.Visible;
            return visible;
        }
    }

    private void ProcessExtraCmds()
    {
        // close event
        if (m_sdIDE != null)
        {
            // Runs only with a live IDE. Close and debug events stay attached, while build events
            // go through the flag-guarded setter.
            m_sdIDEEventHandlerWrapper.AddIDEClosedEvent();
            m_sdIDEEventHandlerWrapper.AddDebugStartingEvent();
            m_sdIDEEventHandlerWrapper.AddDebugStoppedEvent();

            SetEventsExceptDebugRelated(true);
            SetCommandEventsBeforeDebugStart(true);
        }
    }

    /// <summary>
    /// Only tracks the flag. Enabling sets it true and disabling sets it false, with no
    /// subscriptions made here.
    /// </summary>
    private void SetCommandEventsBeforeDebugStart(
        [MarshalAs(UnmanagedType.U1)] bool bEnable)
    {
        if (bEnable)
        {
            if (!m_bActiveCommandEventsBeforeDebugStart)
            {
                m_bActiveCommandEventsBeforeDebugStart = true;
            }
        }
        else
        {
            m_bActiveCommandEventsBeforeDebugStart = false;
        }
    }

    private void SetEventsExceptDebugRelated(
        [MarshalAs(UnmanagedType.U1)] bool bEnable)
    {
        // can not raise events during debugging
        if (m_sdIDE != null)
        {
            if (bEnable)
            {
                // The flag stops a second enable from adding the build handlers twice, which would
                // deliver each build event twice.
                if (!m_bActiveEventsExceptDebugRelated)
                {
                    m_sdIDEEventHandlerWrapper.AddBuildStartedEvent();
                    m_sdIDEEventHandlerWrapper.AddBuildFinishedEvent();
                    m_bActiveEventsExceptDebugRelated = true;
                }
            }
            else
            {
                // Disabling removes the handlers without checking the flag.
                m_sdIDEEventHandlerWrapper.RemoveBuildStartedEvent();
                m_sdIDEEventHandlerWrapper.RemoveBuildFinishedEvent();
                m_bActiveEventsExceptDebugRelated = false;
            }
        }
    }

    /// <summary>
    /// Repairs stale shared state. If the flag is set with no owner, the flag is cleared. If an
    /// owner exists but its IDE no longer reports debugging, the owner unregisters, which clears
    /// both fields.
    /// </summary>
    private static void CorrectDebugingMarkError()
    {
        if (s_isInDebuging)
        {
            if (s_designTimeInDebuging == null || !s_designTimeInDebuging.IsInDebuging)
            {
                if (s_designTimeInDebuging == null)
                    s_isInDebuging = false;
                else
                {
                    s_designTimeInDebuging.UnregisterAsDebugHost();
                }
            }
        }
    }

    [return: MarshalAs(UnmanagedType.U1)]
    private bool IsProjectDirty()
    {
        // Dereferences m_sdIDE directly, so callers must ensure the IDE is present.
        return m_sdIDE.IsDirty ? true : false;
    }

    private void MakeProjectFileWritable()
    {
        if (File.Exists(m_macroProjectPath) &&
            ((File.GetAttributes(m_macroProjectPath) & FileAttributes.ReadOnly) != 0))
        {
            // Setting Normal clears every other attribute on the file, not just ReadOnly.
            File.SetAttributes(m_macroProjectPath, FileAttributes.Normal);
        }
    }

    [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions]
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
        ReleaseResources();
    }

    public void Dispose()
    {
        Dispose(true);
        // Finalization is suppressed after the explicit release.
        GC.SuppressFinalize(this);
    }
}
