/*
 * Tests for DesignTime, which links a MacroModule record in unmanaged memory to an ISharpDeveopIDE
 * object. The test class allocates the module in its constructor. Each test opens a DesignTime on
 * that module with a StandInIDE or a GoneIDE, then drives the IDE's events or calls the
 * DesignTime's own methods. Results are checked through public members, through the module's
 * Status, or by reading private bool fields with reflection. xUnit builds a new instance for every
 * test, so each test gets a fresh module, and Dispose frees it afterwards.
 */
using System;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.Remoting;
using SDACommon;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace DesignTimeBridge.Tests
{
    /// <summary>The IDE the macro manager starts: keeps its state, counts saves, raises its events when driven.</summary>
    class StandInIDE : ISharpDeveopIDE
    {
        public bool Visible { get; set; }
        public bool IsDirty { get; set; }
        public bool IsDebugging { get; private set; }
        /// <summary>
        /// Counts SaveAll calls. The saving theory expects exactly one per SaveCurrentMacroProject,
        /// and the closed-IDE test expects none.
        /// </summary>
        public int SaveCount;

        public event BuildStartedEventHandler BuildStarted;
        public event BuildFinishedEventHandler BuildFinished;
        public event DebugStartingEventHandler DebugStarting;
        public event DebugStoppedEventHandler DebugStopped;
        public event IDEClosedEventHandler IDEClosed;

        public void SaveAll() { SaveCount++; }

        /// <summary>
        /// Raises BuildStarted and then BuildFinished with the given result. The null-conditional
        /// calls let the events fire with no handler attached, which is the case once the
        /// DesignTime has been disposed.
        /// </summary>
        public void Build(bool success)
        {
            BuildStarted?.Invoke();
            BuildFinished?.Invoke(success);
        }

        /// <summary>
        /// IsDebugging changes before the event is raised, so a handler that reads it back during
        /// DebugStarting or DebugStopped sees the new value.
        /// </summary>
        public void StartDebugging() { IsDebugging = true; DebugStarting?.Invoke(); }
        public void StopDebugging() { IsDebugging = false; DebugStopped?.Invoke(); }
        /// <summary>
        /// Visible is cleared before IDEClosed fires. A later ShowIde(true) on the DesignTime that
        /// has let go must leave it false.
        /// </summary>
        public void Close() { Visible = false; IDEClosed?.Invoke(); }
    }

    /// <summary>An IDE whose process has gone: it still takes handlers, but every query fails.</summary>
    class GoneIDE : ISharpDeveopIDE
    {
        /// <summary>
        /// Every property of GoneIDE throws RemotingException, and so does SaveAll, so any query
        /// the DesignTime makes fails.
        /// </summary>
        public bool Visible { get { throw new RemotingException("gone"); } set { throw new RemotingException("gone"); } }
        public bool IsDirty { get { throw new RemotingException("gone"); } }
        public bool IsDebugging { get { throw new RemotingException("gone"); } }
        public void SaveAll() { throw new RemotingException("gone"); }
        /// <summary>
        /// The empty event accessors let the DesignTime subscribe and unsubscribe without error,
        /// and none of these events ever fires.
        /// </summary>
        public event BuildStartedEventHandler BuildStarted { add { } remove { } }
        public event BuildFinishedEventHandler BuildFinished { add { } remove { } }
        public event DebugStartingEventHandler DebugStarting { add { } remove { } }
        public event DebugStoppedEventHandler DebugStopped { add { } remove { } }
        public event IDEClosedEventHandler IDEClosed { add { } remove { } }
    }

    /// <summary>Does the macro manager's part: a module record, an IDE, and the bridge opened on them.</summary>
    public unsafe class DesignTimeTests : IDisposable
    {
        /// <summary>
        /// A single unmanaged block sized for one MacroModule. The DesignTime gets a pointer that
        /// the garbage collector never moves, and the block is freed in Dispose.
        /// </summary>
        readonly IntPtr moduleMemory = Marshal.AllocHGlobal(sizeof(MacroModule));
        MacroModule* Module { get { return (MacroModule*)moduleMemory; } }

        /// <summary>
        /// AllocHGlobal does not clear the memory it returns, so the constructor writes a default
        /// MacroModule before any DesignTime reads it.
        /// </summary>
        public DesignTimeTests() { *Module = new MacroModule(); }

        public void Dispose() { Marshal.FreeHGlobal(moduleMemory); }

        /// <summary>
        /// Every DesignTime opened in one test gets the same Module pointer, including the two
        /// opened in the debug-session test.
        /// </summary>
        DesignTime Open(ISharpDeveopIDE ide) { return new DesignTime(ide, Module); }

        /// <summary>
        /// Reads a private instance bool by name. If the field is renamed, GetField returns null
        /// and the GetValue call throws NullReferenceException.
        /// </summary>
        static bool Field(DesignTime dt, string name)
        {
            return (bool)typeof(DesignTime).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(dt);
        }

        static bool LastBuildSucceeded(DesignTime dt) { return Field(dt, "m_bLastBuildSucceeded"); }
        static bool IsDebugHost(DesignTime dt) { return Field(dt, "m_isDebugHostRegistered"); }

        [Fact]
        public void Build_and_debug_events_from_the_IDE_reach_the_design_time()
        {
            StandInIDE ide = new StandInIDE();
            using (DesignTime dt = Open(ide))
            {
                // Building once with true and once with false shows that the flag follows each
                // BuildFinished, not only the first.
                ide.Build(true);
                Assert.True(LastBuildSucceeded(dt));
                ide.Build(false);
                Assert.False(LastBuildSucceeded(dt));

                ide.StartDebugging();
                Assert.True(IsDebugHost(dt));
                Assert.True(dt.IsInDebuging);
                ide.StopDebugging();
                Assert.False(IsDebugHost(dt));
                Assert.False(dt.IsInDebuging);
            }
        }

        [Fact]
        public void Only_one_design_time_holds_the_debug_session_and_it_keeps_builds_out_while_a_macro_runs()
        {
            StandInIDE ide1 = new StandInIDE(), ide2 = new StandInIDE();
            using (DesignTime dt1 = Open(ide1))
            using (DesignTime dt2 = Open(ide2))
            {
                // Both IDEs start debugging, but only dt1, whose IDE started first, registers as
                // the debug host.
                ide1.StartDebugging();
                ide2.StartDebugging();
                Assert.True(IsDebugHost(dt1));
                Assert.False(IsDebugHost(dt2));

                // ide1 first builds with success. dt1 still reports true after the failed build at
                // 109, which shows that builds between BeforeMacroExecute and AfterMacroExecute
                // are not recorded.
                ide1.Build(true);
                dt1.BeforeMacroExecute();
                dt2.BeforeMacroExecute();
                ide1.Build(false);
                ide2.Build(false);
                Assert.True(LastBuildSucceeded(dt1));
                Assert.False(LastBuildSucceeded(dt2));

                // Once AfterMacroExecute runs, dt1 hears builds again and the failed build clears
                // its flag.
                dt1.AfterMacroExecute();
                ide1.Build(false);
                Assert.False(LastBuildSucceeded(dt1));
                ide1.StopDebugging();
            }
        }

        [Theory]
        [InlineData(true, true, true, ModuleStatus.Enum.Modified, 1)]
        [InlineData(true, false, true, ModuleStatus.Enum.Modified, 0)]
        [InlineData(true, true, false, ModuleStatus.Enum.Unchanged, 0)]
        public void Saving_the_macro_project_saves_all_in_the_IDE(bool changeStatus, bool updateDialog, bool edited, ModuleStatus.Enum status, int dialogUpdates)
        {
            StandInIDE ide = new StandInIDE { IsDirty = edited };
            // MacroDialogUpdates is static and keeps its value across tests, so the test checks
            // only the change made by this save.
            int updatesBefore = Methods.MacroDialogUpdates;
            using (DesignTime dt = Open(ide))
                dt.SaveCurrentMacroProject(changeStatus, updateDialog);
            // Rows: (true, true, edited) gives Modified and one dialog update; (true, false,
            // edited) gives Modified and no update; (true, true, not edited) gives Unchanged and
            // no update. SaveAll runs once in every row.
            Assert.Equal(1, ide.SaveCount);
            Assert.Equal(status, Module->Status);
            Assert.Equal(dialogUpdates, Methods.MacroDialogUpdates - updatesBefore);
        }

        [Fact]
        public void A_closed_IDE_is_let_go()
        {
            StandInIDE ide = new StandInIDE();
            using (DesignTime dt = Open(ide))
            {
                dt.ShowIde(true);
                Assert.True(dt.IsIDEVisible);
                // Closing the IDE makes the DesignTime drop its reference. After that, ShowIde and
                // SaveCurrentMacroProject return without throwing and without reaching the closed
                // IDE.
                ide.Close();
                Assert.Null(dt.SharpDevelopIDE);
                dt.ShowIde(true);
                dt.SaveCurrentMacroProject(true, true);
                Assert.False(ide.Visible);
                Assert.Equal(0, ide.SaveCount);
            }
        }

        [Fact]
        public void A_disposed_design_time_hears_no_more_events()
        {
            StandInIDE ide = new StandInIDE();
            DesignTime dt = Open(ide);
            ide.Build(true);
            // Dispose drops the IDE. The events raised afterwards change neither the last-build
            // flag, which stays true from the build at 158, nor the debug-host flag.
            dt.Dispose();
            Assert.Null(dt.SharpDevelopIDE);
            ide.Build(false);
            ide.StartDebugging();
            Assert.True(LastBuildSucceeded(dt));
            Assert.False(IsDebugHost(dt));
            ide.StopDebugging();
        }

        [Fact]
        public void An_IDE_that_no_longer_answers_is_dropped_when_asked_about_debugging()
        {
            using (DesignTime dt = Open(new GoneIDE()))
            {
                // IsInDebuging returns false instead of propagating the RemotingException, and the
                // unanswering IDE is dropped.
                Assert.False(dt.IsInDebuging);
                Assert.Null(dt.SharpDevelopIDE);
            }
        }
    }
}
