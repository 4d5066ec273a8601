using System;
using System.Threading;
using System.Runtime.InteropServices;
using SDACommon;

// The rest of DesignTime: opening the bridge on an IDE, the build and debug-host bookkeeping the
// event handlers call, and letting go of the IDE.
public partial class DesignTime
{
    /// <summary>
    /// Opens the bridge for one macro module on an IDE the host has started: the IDE's events
    /// are relayed to this instance, which is added to the list of open design times.
    /// </summary>
    public unsafe DesignTime(ISharpDeveopIDE sdIDE, MacroModule* module)
    {
        m_sdIDE = sdIDE;
        m_module = module;
        m_autoEvent = new AutoResetEvent(false);
        m_sdIDEEventHandlerWrapper = new DesignTimeEventHandlerWrapper(this);
        s_listDesignTime.Add(this);
        ProcessExtraCmds();
    }

    public void OnBuildFinished([MarshalAs(UnmanagedType.U1)] bool success)
    {
        m_bLastBuildSucceeded = success;
    }

    private void RegisterAsDebugHost()
    {
        m_isDebugHostRegistered = true;
        s_designTimeInDebuging = this;
        s_isInDebuging = true;
    }

    private void RemoveBreakpointForStepInto()
    {
        // The step-into breakpoint belongs to the macro named for debugging.
        m_macroNameDebug = null;
    }

    /// <summary>Detaches the build and debug events from the IDE and lets go of it.</summary>
    private void DisposeIDE()
    {
        if (m_sdIDE == null)
            return;
        SetEventsExceptDebugRelated(false);
        m_sdIDEEventHandlerWrapper.RemoveDebugStartingEvent();
        m_sdIDEEventHandlerWrapper.RemoveDebugStoppedEvent();
        m_sdIDE = null;
    }

    /// <summary>
    /// Lets go of an IDE that no longer answers (its process has gone), and then, when asked,
    /// gives up the debug session this instance holds.
    /// </summary>
    private void DisposeIDEIfInvalid([MarshalAs(UnmanagedType.U1)] bool unregisterDebugHost)
    {
        ISharpDeveopIDE sdIDE = m_sdIDE;
        if (sdIDE == null)
            return;
        try
        {
            bool visible = sdIDE.Visible;
        }
        catch (Exception)
        {
            m_sdIDE = null;
            if (unregisterDebugHost && m_isDebugHostRegistered)
                UnregisterAsDebugHost();
        }
    }
}
