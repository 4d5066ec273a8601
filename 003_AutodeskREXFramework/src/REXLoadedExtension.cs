/*
 * Loads an extension assembly from a file, creates an instance of a named class in it, and exposes
 * that instance through the REX application interfaces. REXApplicationInstance keeps one
 * IREXApplication2 per object. REXApplicationCaller holds one static IREXApplication shared by the
 * whole process and forwards Modal, Create, Show, Close, Control, Event and Command to it. A load
 * must succeed before the forwarding calls are used. FreeExtension only drops the reference, so
 * the loaded assembly stays in the app domain. Load failures are logged to the "Engine" logger and
 * reported as false or null.
 */
using REX.Common;
using REX.Common.MenuAddin;
using System;

namespace Autodesk.REX.Framework
{
    /// <summary>
    /// REXApplicationInstance
    /// </summary>
    public class REXApplicationInstance
    {
        /// <summary>
        /// Load Extension with Application Interface
        /// </summary>
        /// <param name="File"></param>
        /// <returns></returns>
        public bool LoadExtension(string File)
        {
            return LoadExtension(File, "");
        }

        /// <summary>
        /// Load Extension with Application Interface
        /// </summary>
        /// <param name="File"></param>
        /// <param name="InstanceName"></param>
        /// <returns></returns>
        public bool LoadExtension(string File, string InstanceName)
        {
            bool result = false;
            // The handler is attached just before the load and removed after it. The removal works
            // with a new delegate because delegates compare equal by target and method.
            AppDomain.CurrentDomain.ReflectionOnlyAssemblyResolve += new ResolveEventHandler(CurrentDomain_ReflectionOnlyAssemblyResolve);
            try
            {
#pragma warning disable 618
                System.Reflection.Assembly assembly = System.Reflection.Assembly.LoadFrom(REXEnvironment.LocateModuleX86X64(File));
#pragma warning restore 618
                if (assembly != null)
                {
                    // The class name is matched ignoring case. The as-cast yields null when the
                    // class is missing or does not implement IREXApplication2, and that case is
                    // logged with a stack trace instead of throwing.
                    this.ExtensionRef = (assembly.CreateInstance(InstanceName, true) as IREXApplication2);
                    if (this.ExtensionRef != null)
                        result = true;
                    else
                    {
                        REXLogger.Set("Engine");
                        REXLogger.Log(REXErrors.ErrorCode.eENGINE_APP_INTERFACE, Environment.StackTrace);
                    }
                }
                else
                {
                    REXLogger.Set("Engine");
                    REXLogger.Log(REXLogger.Level.CRITICAL, "Can't load extension assembly: " + File + " / " + InstanceName + "StackTrace: " + Environment.StackTrace);
                }
            }
            catch (Exception e)
            {
                REXLogger.Set("Engine");
                REXLogger.Log(REXErrors.ErrorCode.eENGINE_APP_INTERFACE, e);
            }
            // Runs on every path because the catch absorbs exceptions, so the handler never stays
            // attached after this method.
            AppDomain.CurrentDomain.ReflectionOnlyAssemblyResolve -= new ResolveEventHandler(CurrentDomain_ReflectionOnlyAssemblyResolve);
            return result;
        }

        /// <summary>
        /// CurrentDomain_ReflectionOnlyAssemblyResolve
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        /// <returns></returns>
        private System.Reflection.Assembly CurrentDomain_ReflectionOnlyAssemblyResolve(Object sender, ResolveEventArgs args)
        {
            REXLogger.Set("Engine");
            // Logs the unresolved name and returns null, which leaves that reference unresolved.
            REXLogger.Log(REXLogger.Level.ERROR, "Autodesk.REX.Framework.LoadExtension can't resolve reference to: " + args.Name);
            return null;
        }

        /// <summary>
        /// Free Extension Assembly
        /// </summary>
        public void FreeExtension()
        {
            // Only clears the reference; Extension then returns null until the next successful
            // load.
            ExtensionRef = null;
        }

        /// <summary>
        /// Extension
        /// </summary>
        public IREXApplication2 Extension
        {
            get
            {
                return ExtensionRef;
            }
        }

        /// <summary>
        /// ExtensionRef
        /// </summary>
        IREXApplication2 ExtensionRef;
    }

    /// <summary>
    /// REXApplicationCaller
    /// </summary>
    public class REXApplicationCaller
    {
        /// <summary>
        /// Create Assembly Class
        /// </summary>
        /// <param name="File"></param>
        /// <param name="InstanceName"></param>
        /// <returns></returns>
        public static object CreateAssemblyClass(string File, string InstanceName)
        {
            try
            {
#pragma warning disable 618
                // Returns an object of any type and does no cast, so checking the type is left to
                // the caller.
                System.Reflection.Assembly assembly = System.Reflection.Assembly.LoadFrom(REXEnvironment.LocateModuleX86X64(File));
#pragma warning restore 618
                if (assembly == null)
                    return null;
                else if (InstanceName == "")
                    return null;
                else
                    return assembly.CreateInstance(InstanceName);
            }
            catch (Exception e)
            {
                REXLogger.Set("Engine");
                // Load and construction errors are logged with the file and class name, and null
                // is returned instead of throwing.
                REXLogger.Log(REXErrors.ErrorCode.eENGINE_CREATE_ASSEMBLY, File + " / " + InstanceName, e);
                return null;
            }
        }

        /// <summary>
        /// Load Extension
        /// </summary>
        /// <param name="File"></param>
        /// <returns></returns>
        public static bool LoadExtension(string File)
        {
            return LoadExtension(File, "");
        }

        /// <summary>
        /// Load Extension
        /// </summary>
        /// <param name="File"></param>
        /// <param name="InstanceName"></param>
        /// <returns></returns>
        public static bool LoadExtension(string File, string InstanceName)
        {
            try
            {
                // This is a hard cast, so an object that does not implement IREXApplication throws
                // InvalidCastException, which is caught below. Because the assignment never
                // happens in that case, Extension keeps its previous value.
                Extension = (IREXApplication)CreateAssemblyClass(REXEnvironment.LocateModuleX86X64(File), InstanceName);
                // Null here covers an empty class name, a missing type and any failure that
                // CreateAssemblyClass caught.
                if (Extension == null)
                {
                    REXLogger.Set("Engine");
                    REXLogger.Log(REXErrors.ErrorCode.eENGINE_APP_INTERFACE, Environment.StackTrace);
                    return false;
                }
                return true;
            }
            catch (Exception e)
            {
                REXLogger.Set("Engine");
                REXLogger.Log(REXErrors.ErrorCode.eENGINE_APP_INTERFACE, e);
                return false;
            }
        }

        /// <summary>
        /// Free Extension Assembly
        /// </summary>
        public static void FreeExtension()
        {
            // Every caller in the process shares this field, so freeing it affects every user of
            // the static methods.
            Extension = null;
        }

        /// <summary>
        /// Modal
        /// </summary>
        /// <param name="AppContext"></param>
        /// <returns></returns>
        public static bool Modal(ref REXApplicationContext AppContext)
        {
            // Needs a loaded extension, since Extension is dereferenced with no check.
            return Extension.Modal(ref AppContext);
        }

        /// <summary>
        /// Create
        /// </summary>
        /// <param name="AppContext"></param>
        /// <returns></returns>
        public static bool Create(ref REXApplicationContext AppContext)
        {
            return Extension.Create(ref AppContext);
        }

        /// <summary>
        /// Modal
        /// </summary>
        /// <param name="AppContext"></param>
        /// <returns></returns>
        public static bool Modal(ref REXContext AppContext)
        {
            // The null check covers no extension being loaded and an extension that implements
            // only IREXApplication.
            IREXApplication2 IExtension = Extension as IREXApplication2;
            if (IExtension == null)
                return false;
            // Passed by ref, so the extension may replace the caller's context object.
            return IExtension.Modal(ref AppContext);
        }

        /// <summary>
        /// Create
        /// </summary>
        /// <param name="AppContext"></param>
        /// <returns></returns>
        public static bool Create(ref REXContext AppContext)
        {
            // Same check as the Modal overload: without an IREXApplication2 extension this returns
            // false instead of forwarding.
            IREXApplication2 IExtension = Extension as IREXApplication2;
            if (IExtension == null)
                return false;
            return IExtension.Create(ref AppContext);
        }
 
        /// <summary>
        /// Show
        /// </summary>
        /// <returns></returns>
        public static bool Show()
        {
            // Show, Close, Control, Event and Command all need a loaded extension, since Extension
            // is dereferenced with no check.
            return Extension.Show();
        }

        /// <summary>
        /// Close
        /// </summary>
        public static void Close()
        {
            Extension.Close();
        }

        /// <summary>
        /// Control
        /// </summary>
        /// <returns></returns>
        public static object Control()
        {
            return Extension.Control();
        }

        /// <summary>
        /// Event
        /// </summary>
        /// <param name="EventStruct"></param>
        /// <returns></returns>
        public static object Event(ref REXEvent EventStruct)
        {
            // The event struct is passed by ref, so changes the extension makes to it reach the
            // caller.
            return Extension.Event(ref EventStruct);
        }

        /// <summary>
        /// Command
        /// </summary>
        /// <param name="CommandStruct"></param>
        /// <returns></returns>
        public static object Command(ref REXCommand CommandStruct)
        {
            // The command struct is passed by ref in the same way, so the extension's changes
            // reach the caller.
            return Extension.Command(ref CommandStruct);
        }

        /// <summary>
        /// Extension
        /// </summary>
        static IREXApplication Extension = null;
    }
}
