/*
 * Resolves assembly names on behalf of a requesting assembly by searching a list of directories
 * under the REX installation for a matching .dll or .exe, then loading the first match with
 * Assembly.LoadFrom. Every outcome, including a failed lookup stored as null, is cached per
 * requesting assembly in a two-level dictionary, so a repeated request is answered without
 * touching the disk. The directories searched are, in order, the requester's own folder and its
 * culture subfolder, a shared StaticPaths list built once from REXEnvironment paths, and any
 * AssembliesPaths that callers added. The map and both path lists are static, so every caller in
 * the process shares them.
 */
using REX.Common;
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Runtime.Remoting.Messaging;

//*****************************************
namespace Autodesk.REX.Framework
{
    /// <summary>
    /// Check Assemblies to load.
    /// </summary>
    public class REXAssemblies
    {
        /// <summary>
        /// Map of resolved assemblies per requesting assembly
        /// </summary>
        static Dictionary<string, Dictionary<string, Assembly>> AssemblyMap = new Dictionary<string, Dictionary<string, Assembly>>();

        /// <summary>
        /// Resolve Assembly of REX LoadExtension application caller
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        public static Assembly Resolve(object sender, ResolveEventArgs args, Assembly ExecutingAssembly)
        {
            return Resolve(sender, args, Assembly.GetExecutingAssembly().GetName().Version.Major.ToString(), ExecutingAssembly);
        }

        /// <summary>
        /// Resolve Assembly of REX LoadExtension application caller
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        /// <param name="VersionName"></param>
        /// <returns></returns>
        public static Assembly Resolve(object sender, ResolveEventArgs args, string VersionName, Assembly ExecutingAssembly)
        {
            bool Exists;
            // Exists tells a cached null, left by an earlier failed search, apart from having no
            // entry, so a name that failed once returns null at once without searching again.
            Assembly assembly = GetAssemblyFromMap(ExecutingAssembly, args.Name, out Exists);
            if (Exists)
                return assembly;

            REXEnvironment Environment = new REXEnvironment(VersionName);
            // If the engine directory for this version name is missing, the whole search is
            // skipped and null is cached for the name.
            string path = Environment.GetPath(REXEnvironment.PathType.Engine);
            if (Directory.Exists(path))
            {
                // A request for the requesting assembly itself, compared by full display name, is
                // answered with that assembly directly.
                if (args.Name == ExecutingAssembly.GetName().FullName)
                {
                    AddAssemblyToMap(ExecutingAssembly, args.Name, ExecutingAssembly);
                    return ExecutingAssembly;
                }
                string filename = "";
                List<string> Extensions = new List<string> { ".dll", ".exe" };
                // The requester's folder and its culture-named subfolder are searched before any
                // shared path, so copies placed next to the requester are found first.
                List<string> LoadPaths = new List<string> { Path.GetDirectoryName(ExecutingAssembly.Location), System.IO.Path.GetDirectoryName(ExecutingAssembly.Location) + @"\" + Environment.GetCultureInfo() };
                // The shared list is built only while it is empty, so later calls reuse it even
                // when they pass a different version name.
                if (StaticPaths.Count == 0)
                {
                    StaticPaths.Add(Environment.GetPath(REXEnvironment.PathType.Foundation));
                    StaticPaths.Add(Environment.GetPath(REXEnvironment.PathType.Interop));
                    StaticPaths.Add(Environment.GetPath(REXEnvironment.PathType.Components));
                    string CHpath = Environment.GetPath(REXEnvironment.PathType.Components);
                    if (Directory.Exists(CHpath))
                    {
                        // Only the immediate subfolders of the components folder are added, not
                        // deeper levels.
                        StaticPaths.AddRange(Directory.GetDirectories(CHpath));
                    }
                    StaticPaths.Add(Environment.GetModulePath(REXEnvironment.PathType.Engine, "Shared"));
                    StaticPaths.Add(Environment.GetModulePath(REXEnvironment.PathType.Engine, "Shared.ASD"));
                    StaticPaths.Add(Environment.GetModulePath(REXEnvironment.PathType.Engine, "Shared.Robot"));
                    StaticPaths.Add(Environment.GetModulePath(REXEnvironment.PathType.Engine, "Shared.Revit"));
                    StaticPaths.Add(Path.Combine(path, "Assemblies"));
                    StaticPaths.Add(Path.Combine(path, "AssemblyCache"));
                    string BSpath = Environment.GetModulePath(REXEnvironment.PathType.Engine, "Shared");
                    if (Directory.Exists(BSpath))
                    {
                        StaticPaths.AddRange(Directory.GetDirectories(BSpath));
                    }
                    // The engine root itself is the last shared path searched.
                    StaticPaths.Add(path);
                }
                LoadPaths.AddRange(StaticPaths);
                // Paths that callers add are searched after every shared path.
                LoadPaths.AddRange(AssembliesPaths);
                foreach (string Dir in LoadPaths)
                {
                    foreach (string Ext in Extensions)
                    {
                        string name;
                        if (args.Name.IndexOf(",") > -1)
                        {
                            name = args.Name.Substring(0, args.Name.IndexOf(",")) + Ext;
                        }
                        else
                        {
                            name = args.Name + Ext;
                        }
                        // The existence check applies to the path that LocateModuleX86X64 returns
                        // for the combined folder and file name.
                        filename = REXEnvironment.LocateModuleX86X64(Path.Combine(Dir, name));
                        if (File.Exists(filename))
                        {
                            try
                            {
                                assembly = Assembly.LoadFrom(filename);
                                // The first file that exists and loads wins, and it is cached
                                // under the full requested name.
                                AddAssemblyToMap(ExecutingAssembly, args.Name, assembly);
                                return assembly;
                            }
                            catch
                            {
                                // A load failure leaves only the extension loop, so the .exe in
                                // that folder is not tried and the search goes on to the next
                                // directory.
                                break;
                            }
                        }
                    }
                }
            }
            // A null result is cached as well, so this name is never searched again for this
            // requester.
            AddAssemblyToMap(ExecutingAssembly, args.Name, null);
            return null;
        }

        /// <summary>
        /// Add assembly to assembly map
        /// </summary>
        /// <param name="reqAssembly"></param>
        /// <param name="Name"></param>
        /// <param name="assembly"></param>
        private static void AddAssemblyToMap(Assembly reqAssembly, string Name, Assembly assembly)
        {
            // With a null requester nothing is cached.
            if (reqAssembly != null)
            {
                Dictionary<string, Assembly> names;
                // Outer keys are requester full names, so two assemblies with the same identity
                // share one cache entry.
                if (!AssemblyMap.ContainsKey(reqAssembly.FullName))
                {
                    names = new Dictionary<string, Assembly>();
                    AssemblyMap.Add(reqAssembly.FullName, names);
                }
                else
                {
                    names = AssemblyMap[reqAssembly.FullName];
                }
                if (names.ContainsKey(Name))
                {
                    // A later result overwrites the cached one for the same name.
                    names[Name] = assembly;
                }
                else
                {
                    names.Add(Name, assembly);
                }
            }
        }

        /// <summary>
        /// Get assembly from map
        /// </summary>
        /// <param name="reqAssembly"></param>
        /// <param name="Name"></param>
        /// <param name="Exists"></param>
        /// <returns></returns>
        private static Assembly GetAssemblyFromMap(Assembly reqAssembly, string Name, out bool Exists)
        {
            // Returns null with Exists false when there is no entry, and returns the stored value
            // with Exists true even when that value is null.
            if ((reqAssembly != null) && AssemblyMap.ContainsKey(reqAssembly.FullName))
            {
                Dictionary<string, Assembly> names = AssemblyMap[reqAssembly.FullName];
                if (names.ContainsKey(Name))
                {
                    Exists = true;
                    return names[Name];
                }
            }
            Exists = false;
            return null;
        }

        /// <summary>
        /// static paths
        /// </summary>

        static private List<string> staticPaths;

        /// <summary>
        /// static assembly paths
        /// </summary>
        /// <value>
        /// The assemblies paths.
        /// </value>
        static public List<string> AssembliesPaths
        {
            get
            {
                // Created on first access, so callers never receive null. Resolve reads this list
                // on every uncached lookup, so paths added later take effect on the next such
                // lookup.
                if (assembliesPaths == null)
                {
                    assembliesPaths = new List<string>();
                }
                return assembliesPaths;
            }
        }

        /// <summary>
        /// assemblies paths
        /// </summary>

        static private List<string> assembliesPaths;

        /// <summary>
        /// static paths
        /// </summary>
        /// <value>
        /// The static paths.
        /// </value>
        static public List<string> StaticPaths
        {
            get
            {
                // Resolve fills this list only when it is empty, so anything added here before the
                // first Resolve prevents the default paths from being added.
                if (staticPaths == null)
                {
                    staticPaths = new List<string>();
                }
                return staticPaths;
            }
        }
    }
}
