// Stand-in for the drawing engine's registration utility (vdRegTLB.RegUtil). There is no COM
// here, so nothing is registered with the system: each request is recorded in Calls and logged to
// the console writer, and succeeds only when the named file is in the given folder.
using System;
using System.Collections.Generic;
using System.IO;

namespace vdRegTLB
{
    public static class RegUtil
    {
        /// <summary>Every request, as "Method file", in the order made.</summary>
        public static readonly List<string> Calls = new List<string>();

        private static TextWriter writer = Console.Out;

        /// <summary>Sets where the log lines go and returns the writer used before.</summary>
        public static TextWriter SetConsoleWriter(TextWriter newWriter)
        {
            TextWriter previous = writer;
            writer = newWriter;
            return previous;
        }

        public static void FixRegistryTypeLib(string guid) { Request("FixRegistryTypeLib", guid, null); }

        public static bool RegisterAssemblyAndTLB(string file, string dir) { return Request("RegisterAssemblyAndTLB", file, dir); }
        public static bool RegisterTLB(string file, string dir) { return Request("RegisterTLB", file, dir); }
        public static bool RegisterServer(string file, string dir) { return Request("RegisterServer", file, dir); }
        public static bool UnRegisterAssemblyAndTLB(string file, string dir) { return Request("UnRegisterAssemblyAndTLB", file, dir); }
        public static bool UnRegisterTLB(string file, string dir) { return Request("UnRegisterTLB", file, dir); }
        public static bool UnRegisterServer(string file, string dir) { return Request("UnRegisterServer", file, dir); }

        private static bool Request(string method, string file, string dir)
        {
            bool found = dir == null || File.Exists(Path.Combine(dir, file));
            Calls.Add(method + " " + file);
            writer.WriteLine(method + " " + file + (found ? ": done" : ": file not found"));
            return found;
        }
    }
}
