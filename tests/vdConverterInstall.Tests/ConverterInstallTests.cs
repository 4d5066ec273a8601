/*
 * Drives the ConverterInstall installer against Mono's registry, which is redirected to a
 * per-process temp folder. InstallHost fills an InstallContext from "NAME=value" strings and
 * exposes Install, OnAfterInstall and OnBeforeUninstall. Tests cover refused serials and the
 * evaluation values written under the classes root. They also cover refusing a second ray
 * evaluation, and the developer install's registrations, log and dialogs followed by uninstall.
 * Parallel runs are disabled because the registry and RegUtil.Calls are shared between tests.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration.Install;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using vdConverterInstall;
using vdRegTLB;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace vdConverterInstall.Tests
{
    /// <summary>
    /// Does the installer host's part: sets the parameters, calls Install or Uninstall, and raises
    /// the after-install and before-uninstall steps as the Installer base class does on Windows.
    /// </summary>
    class InstallHost : ConverterInstall
    {
        public InstallHost(params string[] parameters)
        {
            Context = new InstallContext();
            foreach (string p in parameters)
            {
                // Splits only at the first '=', so a value may itself contain '='; a repeated name
                // keeps its last value.
                string[] kv = p.Split(new[] { '=' }, 2);
                Context.Parameters[kv[0]] = kv[1];
            }
        }

        /// <summary>
        /// Each step gets an empty state dictionary, since these tests look only at registry, log
        /// and dialog effects.
        /// </summary>
        public void RunInstall() { Install(new Hashtable()); }
        public void AfterInstall() { OnAfterInstall(new Hashtable()); }
        public void BeforeUninstall() { OnBeforeUninstall(new Hashtable()); }
    }

    public class ConverterInstallTests : IDisposable
    {
        /// <summary>
        /// Includes the process id, so separate test processes use separate registry and file
        /// folders.
        /// </summary>
        static readonly string Temp = Path.Combine(Path.GetTempPath(), "vdinstall-tests-" + System.Diagnostics.Process.GetCurrentProcess().Id);

        static ConverterInstallTests()
        {
            // Mono keeps the machine registry here; set before the first registry use.
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Temp, "registry"));
        }

        /// <summary>
        /// xUnit disposes the test class after each test, so every test starts with an empty
        /// classes root.
        /// </summary>
        public void Dispose()
        {
            foreach (string name in Registry.ClassesRoot.GetSubKeyNames())
                Registry.ClassesRoot.DeleteSubKeyTree(name);
        }

        /// <summary>Every key under the classes root that holds values, found without naming it.</summary>
        static List<RegistryKey> KeysWithValues(RegistryKey key)
        {
            List<RegistryKey> found = new List<RegistryKey>();
            foreach (string name in key.GetSubKeyNames())
            {
                RegistryKey sub = key.OpenSubKey(name, true);
                // A key is listed only if it holds values itself, and its children are searched
                // either way. Keys are opened writable so a test can change their values.
                if (sub.ValueCount > 0)
                    found.Add(sub);
                found.AddRange(KeysWithValues(sub));
            }
            return found;
        }

        [Theory]
        [InlineData("0000000000000000")]
        [InlineData("12345")]
        public void A_wrong_serial_is_refused_and_nothing_is_written(string serial)
        {
            // Both serials make Install throw with the message "Invalid Serial" before any value
            // reaches the classes root.
            InstallException e = Assert.Throws<InstallException>(() => new InstallHost("SERIAL=" + serial).RunInstall());
            Assert.Equal("Invalid Serial", e.Message);
            Assert.Empty(KeysWithValues(Registry.ClassesRoot));
        }

        [Theory]
        [InlineData("1", 4)]
        [InlineData("0", 0)]
        public void The_evaluation_install_writes_the_four_trial_values(string eval, int values)
        {
            // EVAL=1 writes four values, all empty strings; EVAL=0 writes none, so the All check
            // has nothing to test.
            new InstallHost("EVAL=" + eval).RunInstall();
            List<RegistryKey> keys = KeysWithValues(Registry.ClassesRoot);
            Assert.Equal(values, keys.Sum(k => k.ValueCount));
            Assert.All(keys.SelectMany(k => k.GetValueNames().Select(n => k.GetValue(n))), v => Assert.Equal("", v));
        }

        [Fact]
        public void The_ray_evaluation_is_refused_once_the_trial_values_hold_data()
        {
            new InstallHost("EVAL=1", "DEV_VDRAY=1").RunInstall();
            // Single asserts that the first install left exactly one key with values; every value
            // then gets data "x" before the second install.
            RegistryKey key = KeysWithValues(Registry.ClassesRoot).Single();
            foreach (string name in key.GetValueNames())
                key.SetValue(name, "x");
            InstallException e = Assert.Throws<InstallException>(() => new InstallHost("EVAL=1", "DEV_VDRAY=1").RunInstall());
            Assert.Contains("already a registered version", e.Message);
        }

        [Fact]
        public void The_developer_install_registers_the_components_and_uninstall_reverses_it()
        {
            string dest = Path.Combine(Temp, "dest");
            string target = Path.Combine(Temp, "target");
            Directory.CreateDirectory(dest);
            Directory.CreateDirectory(Path.Combine(target, "dotnethelpfiles"));
            // An empty MiviTro.Geometry.dll is enough for its registration to be logged as done in
            // dest's vdsetup.log.
            File.WriteAllText(Path.Combine(dest, "MiviTro.Geometry.dll"), "");
            // The destination folder is given through this Path value, and the AssemblyFoldersEx
            // key's default value is later expected to equal it.
            using (RegistryKey vdf = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\MiviTro\VDF"))
                vdf.SetValue("Path", dest);
            const string folders = @"SOFTWARE\Microsoft\.NETFramework\v2.0.50727\AssemblyFoldersEx\MiviTro 6028";
            RegUtil.Calls.Clear();

            // AfterInstall opens modal dialogs, so it runs under WithDialogsClosed, which closes
            // them and returns their titles in order.
            List<string> dialogs = WithDialogsClosed(() => new InstallHost("DEV=" + target).AfterInstall());

            // RegUtil.Calls holds one string per call, counted here by prefix: 11 type-library
            // fixes and 13 registrations.
            Assert.Equal(11, RegUtil.Calls.Count(c => c.StartsWith("FixRegistryTypeLib")));
            Assert.Equal(13, RegUtil.Calls.Count(c => c.StartsWith("Register")));
            Assert.Contains("RegisterAssemblyAndTLB MiviTro.Geometry.dll: done", File.ReadAllLines(Path.Combine(dest, "vdsetup.log")));
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(folders))
                Assert.Equal(dest, key.GetValue(""));
            // The components still missing from dest give the warning; the samples dialog always follows.
            Assert.Equal(new[] { "MiviTro Installation Warning", "MiviTro Samples" }, dialogs);

            RegUtil.Calls.Clear();
            new InstallHost("DEV=" + target).BeforeUninstall();
            // Uninstall makes one UnRegister call for each of the 13 registrations and removes the
            // AssemblyFoldersEx key.
            Assert.Equal(13, RegUtil.Calls.Count(c => c.StartsWith("UnRegister")));
            Assert.Null(Registry.LocalMachine.OpenSubKey(folders));
        }

        [Fact]
        public void Without_DEV_the_install_steps_are_skipped()
        {
            RegUtil.Calls.Clear();
            new InstallHost().AfterInstall();
            new InstallHost().BeforeUninstall();
            // Without a DEV parameter neither step records any RegUtil call.
            Assert.Empty(RegUtil.Calls);
        }

        /// <summary>Runs an action that opens modal dialogs, closing each one as it comes up; gives their titles.</summary>
        static List<string> WithDialogsClosed(Action action)
        {
            List<string> titles = new List<string>();
            // This is the Windows Forms timer, whose ticks run on the message loop of the open
            // modal dialog, so it can close the dialog while action is blocked.
            using (Timer timer = new Timer { Interval = 200 })
            {
                timer.Tick += (s, e) =>
                {
                    // ToList takes a copy first, because closing a form changes
                    // Application.OpenForms during the loop.
                    foreach (Form f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                    {
                        titles.Add(f.Text);
                        f.Close();
                    }
                };
                timer.Start();
                action();
            }
            return titles;
        }
    }
}
