// Stand-in for the extension host's common library (REX.Common): only the types and members that
// 003_AutodeskREXFramework calls. The install folders live under the folder named by the
// REX_ROOT environment variable (default: <local application data>/REX), one subfolder per version.
using System;
using System.Diagnostics;
using System.Globalization;
using System.IO;

namespace REX.Common
{
    // Used only as property types of the context bags.
    public enum REXInterfaceType { }
    public enum REXUnitsSystemType { }
    public enum REXMode { }
    public enum REXControlMode { }
    public enum REXPresentationTechnologyType { }

    public interface IREXPreferences { }
    public interface IREXUnits { }
    public interface IREXSystem { }
    public interface IREXManager { }

    // What the host hands an extension; passed through by reference only.
    public class REXApplicationContext { }
    public class REXContext { }
    public class REXEvent { }
    public class REXCommand { }

    /// <summary>The interface every extension class implements.</summary>
    public interface IREXApplication
    {
        bool Modal(ref REXApplicationContext context);
        bool Create(ref REXApplicationContext context);
        bool Show();
        void Close();
        object Control();
        object Event(ref REXEvent eventStruct);
        object Command(ref REXCommand commandStruct);
    }

    public interface IREXApplication2 : IREXApplication
    {
        bool Modal(ref REXContext context);
        bool Create(ref REXContext context);
    }

    public static class REXErrors
    {
        public enum ErrorCode { eENGINE_APP_INTERFACE, eENGINE_CREATE_ASSEMBLY }
    }

    /// <summary>Writes log lines to the trace listeners, prefixed by the category last Set.</summary>
    public static class REXLogger
    {
        public enum Level { CRITICAL, ERROR }

        [ThreadStatic] private static string category;

        public static void Set(string name) { category = name; }
        public static void Log(REXErrors.ErrorCode code, string text) { Write(code.ToString(), text); }
        public static void Log(REXErrors.ErrorCode code, Exception e) { Write(code.ToString(), e.ToString()); }
        public static void Log(REXErrors.ErrorCode code, string text, Exception e) { Write(code.ToString(), text + ": " + e); }
        public static void Log(Level level, string text) { Write(level.ToString(), text); }

        private static void Write(string kind, string text)
        {
            Trace.WriteLine("[" + category + "] " + kind + ": " + text);
        }
    }

    /// <summary>The install folders of one version of the host.</summary>
    public class REXEnvironment
    {
        public enum PathType { Engine, Foundation, Interop, Components }

        private readonly string versionName;

        public REXEnvironment(string versionName) { this.versionName = versionName ?? ""; }

        private static string Root
        {
            get
            {
                string root = Environment.GetEnvironmentVariable("REX_ROOT");
                return string.IsNullOrEmpty(root)
                    ? Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "REX")
                    : root;
            }
        }

        public string GetPath(PathType type) { return Path.Combine(Path.Combine(Root, versionName), type.ToString()); }

        public string GetModulePath(PathType type, string module) { return Path.Combine(Path.Combine(GetPath(type), "Modules"), module); }

        public string GetCultureInfo() { return CultureInfo.CurrentUICulture.Name; }

        /// <summary>The x64 or x86 copy beside the file when the running process wants one and it exists, else the file.</summary>
        public static string LocateModuleX86X64(string file)
        {
            string platform = Path.Combine(Path.Combine(Path.GetDirectoryName(file) ?? "", Environment.Is64BitProcess ? "x64" : "x86"), Path.GetFileName(file));
            return File.Exists(platform) ? platform : file;
        }
    }
}

namespace REX.Common.UiAddin { internal static class Namespace { } }
namespace REX.Common.MenuAddin { internal static class Namespace { } }
