/*
 * Tests the extension host, its assembly resolver, the project-template wizard and the context
 * copy constructors against two small recording fakes. RecordingExtension and RecordingWizard
 * append a tag to a static list on each call, so a test clears the list first and then compares
 * the whole list with the order it expects. The static constructor points REX_ROOT at a temp
 * folder named after the process and creates the engine folder for version "T" there, which the
 * resolver and wizard tests need. The static lists, the resolver's path list and the environment
 * variable are shared, and parallel test runs are turned off for the assembly, so no two tests
 * touch them at once.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using Autodesk.REX.Framework;
using EnvDTE;
using Microsoft.VisualStudio.TemplateWizard;
using REX.Common;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Autodesk.REX.Framework.Tests
{
    /// <summary>An extension as the host loads it: records each call it gets.</summary>
    public class RecordingExtension : IREXApplication2
    {
        /// <summary>
        /// Static, so the test can read what was recorded by the instance the host creates from the
        /// class name.
        /// </summary>
        public static readonly List<string> Calls = new List<string>();
        /// <summary>
        /// The Modal and Create overloads record different tags, so the expected list shows which
        /// context type the caller passed on.
        /// </summary>
        public bool Modal(ref REXApplicationContext c) { Calls.Add("Modal(app)"); return true; }
        public bool Create(ref REXApplicationContext c) { Calls.Add("Create(app)"); return true; }
        public bool Modal(ref REXContext c) { Calls.Add("Modal"); return true; }
        public bool Create(ref REXContext c) { Calls.Add("Create"); return true; }
        public bool Show() { Calls.Add("Show"); return true; }
        public void Close() { Calls.Add("Close"); }
        /// <summary>
        /// Returns the extension itself, so the test can check the type the caller hands back from
        /// Control.
        /// </summary>
        public object Control() { Calls.Add("Control"); return this; }
        public object Event(ref REXEvent e) { Calls.Add("Event"); return null; }
        public object Command(ref REXCommand c) { Calls.Add("Command"); return null; }
    }

    /// <summary>
    /// A public class that does not implement IREXApplication2, used to show that loading it is
    /// refused.
    /// </summary>
    public class NotAnExtension { }

    /// <summary>The inner wizard a template names: records the calls, adds only .cs items.</summary>
    public class RecordingWizard : IWizard
    {
        public static readonly List<string> Calls = new List<string>();
        public void BeforeOpeningFile(ProjectItem projectItem) { Calls.Add("BOF"); }
        public void ProjectFinishedGenerating(Project project) { Calls.Add("PFG"); }
        public void ProjectItemFinishedGenerating(ProjectItem projectItem) { Calls.Add("PIFG"); }
        public void RunFinished() { Calls.Add("RF"); }
        /// <summary>
        /// The run kind is part of the tag, so "RS:AsNewProject" shows that the outer wizard passed
        /// the run kind through unchanged.
        /// </summary>
        public void RunStarted(object automationObject, Dictionary<string, string> replacementsDictionary, WizardRunKind runKind, object[] customParams) { Calls.Add("RS:" + runKind); }
        /// <summary>
        /// Accepts only paths ending in ".cs", so the outer wizard's answers for "Program.cs" and
        /// "notes.txt" show whether it asked this wizard.
        /// </summary>
        public bool ShouldAddProjectItem(string filePath) { return filePath.EndsWith(".cs"); }
    }

    public class FrameworkTests
    {
        /// <summary>
        /// The version name used both for the engine folder and for the wizard's "$REXSDKVersion$"
        /// replacement.
        /// </summary>
        const string Version = "T";
        /// <summary>
        /// The process id in the folder name keeps two test processes from sharing a folder.
        /// </summary>
        static readonly string Root = Path.Combine(Path.GetTempPath(), "rex-tests-" + System.Diagnostics.Process.GetCurrentProcess().Id);
        /// <summary>
        /// The path of this test assembly, from which the extension and wizard classes are loaded
        /// by name.
        /// </summary>
        static readonly string Here = typeof(FrameworkTests).Assembly.Location;

        static FrameworkTests()
        {
            // The host's install folders: an engine folder for version T.
            Environment.SetEnvironmentVariable("REX_ROOT", Root);
            // REXEnvironment builds the path from REX_ROOT, so the variable must be set before
            // this line.
            Directory.CreateDirectory(new REXEnvironment(Version).GetPath(REXEnvironment.PathType.Engine));
        }

        [Fact]
        public void Caller_loads_an_extension_and_drives_it()
        {
            RecordingExtension.Calls.Clear();
            // Loads by full type name from this assembly file; the extension stays loaded in the
            // caller for the calls that follow.
            Assert.True(REXApplicationCaller.LoadExtension(Here, typeof(RecordingExtension).FullName));
            REXContext context = new REXContext();
            REXApplicationContext appContext = new REXApplicationContext();
            REXEvent ev = new REXEvent();
            REXCommand cmd = new REXCommand();
            Assert.True(REXApplicationCaller.Create(ref context));
            Assert.True(REXApplicationCaller.Modal(ref appContext));
            Assert.True(REXApplicationCaller.Show());
            Assert.IsType<RecordingExtension>(REXApplicationCaller.Control());
            REXApplicationCaller.Event(ref ev);
            REXApplicationCaller.Command(ref cmd);
            REXApplicationCaller.Close();
            // The list shows each caller method reached the matching extension method once, in
            // call order, and that the REXApplicationContext overload of Modal was the one used.
            Assert.Equal(new[] { "Create", "Modal(app)", "Show", "Control", "Event", "Command", "Close" }, RecordingExtension.Calls);

            // A failed load replaces the extension loaded before.
            Assert.False(REXApplicationCaller.LoadExtension(Here, ""));
            // With no extension loaded after the failed load, Create returns false instead of
            // reaching the old one.
            Assert.False(REXApplicationCaller.Create(ref context));
        }

        /// <summary>
        /// The lower-case name still loads, so the class lookup ignores case; NotAnExtension exists
        /// but is refused because it lacks the interface.
        /// </summary>
        [Theory]
        [InlineData("autodesk.rex.framework.tests.recordingextension", true)]
        [InlineData("Autodesk.REX.Framework.Tests.NotAnExtension", false)]
        public void Instance_loads_only_classes_implementing_the_extension_interface(string className, bool loaded)
        {
            REXApplicationInstance instance = new REXApplicationInstance();
            Assert.Equal(loaded, instance.LoadExtension(Here, className));
            // After a refused load, Extension is not a RecordingExtension.
            Assert.Equal(loaded, instance.Extension is RecordingExtension);
        }

        [Fact]
        public void Instance_refuses_a_missing_file()
        {
            // The file sits under Root but is never created.
            Assert.False(new REXApplicationInstance().LoadExtension(Path.Combine(Root, "none.dll"), typeof(RecordingExtension).FullName));
        }

        [Fact]
        public void Resolve_searches_the_added_paths_and_caches_misses()
        {
            string extra = Path.Combine(Root, "extra");
            Directory.CreateDirectory(extra);
            // AssembliesPaths is static, so the extra folder stays in the search for the rest of
            // the test process.
            REXAssemblies.AssembliesPaths.Add(extra);
            // A real assembly from beside the test assembly, so loading the copy succeeds.
            string envdte = Path.Combine(Path.GetDirectoryName(Here), "envdte.dll");
            File.Copy(envdte, Path.Combine(extra, "envdte.dll"), true);
            // A requester whose own folder has neither file.
            Assembly requester = typeof(object).Assembly;

            // The request carries a version part, yet the loaded assembly's simple name is envdte,
            // found through the added folder.
            Assembly found = REXAssemblies.Resolve(this, new ResolveEventArgs("envdte, Version=8.0.0.0"), Version, requester);
            Assert.Equal("envdte", found.GetName().Name);

            Assert.Null(REXAssemblies.Resolve(this, new ResolveEventArgs("LateArrival"), Version, requester));
            File.Copy(envdte, Path.Combine(extra, "LateArrival.dll"), true);
            // The file now exists but the earlier miss is remembered, so the second request still
            // returns null.
            Assert.Null(REXAssemblies.Resolve(this, new ResolveEventArgs("LateArrival"), Version, requester));

            // No search at all for a version that has no engine folder.
            Assert.Null(REXAssemblies.Resolve(this, new ResolveEventArgs("envdte"), "no-such-version", requester));
        }

        [Fact]
        public void Wizard_forwards_every_call_to_the_inner_wizard_its_template_names()
        {
            RecordingWizard.Calls.Clear();
            REXVisualStudioWizard wizard = new REXVisualStudioWizard();
            // The three keys give the SDK version and the simple assembly name and full class name
            // of the inner wizard to create.
            Dictionary<string, string> replacements = new Dictionary<string, string>
            {
                { "$REXSDKVersion$", Version },
                { "$REXSDKWizardAssembly$", typeof(RecordingWizard).Assembly.GetName().Name },
                { "$REXSDKWizardClass$", typeof(RecordingWizard).FullName },
            };
            // Null automation object and project items are passed; the recording wizard never uses
            // them.
            wizard.RunStarted(null, replacements, WizardRunKind.AsNewProject, new object[0]);
            wizard.ProjectFinishedGenerating(null);
            wizard.ProjectItemFinishedGenerating(null);
            wizard.BeforeOpeningFile(null);
            wizard.RunFinished();
            // Each outer call reached the inner wizard once, in the order made.
            Assert.Equal(new[] { "RS:AsNewProject", "PFG", "PIFG", "BOF", "RF" }, RecordingWizard.Calls);
            // ShouldAddProjectItem answers with the inner wizard's result: yes for the .cs file,
            // no for the .txt file.
            Assert.True(wizard.ShouldAddProjectItem("Program.cs"));
            Assert.False(wizard.ShouldAddProjectItem("notes.txt"));
        }

        [Fact]
        public void Wizard_without_its_inner_wizard_adds_nothing()
        {
            RecordingWizard.Calls.Clear();
            REXVisualStudioWizard wizard = new REXVisualStudioWizard();
            // The default wizard assembly is not installed.
            wizard.RunStarted(null, new Dictionary<string, string> { { "$REXSDKVersion$", Version } }, WizardRunKind.AsNewProject, new object[0]);
            wizard.RunFinished();
            // No inner wizard was created, so nothing was recorded.
            Assert.Empty(RecordingWizard.Calls);
            // Without an inner wizard even a .cs file is not added.
            Assert.False(wizard.ShouldAddProjectItem("Program.cs"));
        }

        [Fact]
        public void Context_copies_get_their_own_maps_sharing_the_values()
        {
            // One object placed in several maps, so reference checks can show values are shared
            // rather than copied.
            object shared = new object();
            REXContextProduct product = new REXContextProduct
            {
                Objects = new Dictionary<string, object> { { "o", shared } },
                Data = new Dictionary<string, string> { { "d", "1" } },
                Resources = new Dictionary<string, object>(),
                References = new Dictionary<string, object>(),
                Version = new Version(2, 5),
            };
            REXContextProduct productCopy = new REXContextProduct(product);
            productCopy.Data["d"] = "2";
            // Changing the copy's Data leaves the original's "1", so the copy has its own
            // dictionary.
            Assert.Equal("1", product.Data["d"]);
            Assert.Same(shared, productCopy.Objects["o"]);
            Assert.Equal(product.Version, productCopy.Version);
            // Version is cloned: equal in value but a different object.
            Assert.NotSame(product.Version, productCopy.Version);
            product.Version = null;
            // A null Version copies as null.
            Assert.Null(new REXContextProduct(product).Version);

            REXContextControl control = new REXContextControl { Parent = shared, References = new Dictionary<string, object> { { "r", shared } } };
            REXContextControl controlCopy = new REXContextControl(control);
            controlCopy.References.Clear();
            // Clearing the copy's References leaves the original's single entry in place.
            Assert.Single(control.References);
            Assert.Same(shared, controlCopy.Parent);

            REXContextEngine engine = new REXContextEngine { References = new Dictionary<string, object>() };
            REXContextEngine engineCopy = new REXContextEngine(engine);
            // The engine copy also gets its own References dictionary.
            Assert.NotSame(engine.References, engineCopy.References);
        }
    }
}
