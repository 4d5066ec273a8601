/*
 * Three property bags carry context between the REX engine and an extension. The product bag holds
 * the interface type, named objects, string data, resources, references and version. The control
 * bag holds engine version, parent object, units system, modes, language, culture name and
 * presentation technology. The engine bag holds the preferences, units, system and manager
 * services. Each class has an empty constructor that leaves its reference members null, plus a
 * copy constructor. In a copy, the top-level dictionaries are new, so keys added or removed on the
 * copy do not reach the source, but the values in them, the parent object and the service
 * interfaces are shared with the source.
 */
using REX.Common;
using System;
using System.Collections.Generic;

namespace Autodesk.REX.Framework
{
    /// <summary>
    /// REXContextProduct
    /// </summary>
    public class REXContextProduct
    {
        /// <summary>
        /// type
        /// </summary>
        private REXInterfaceType type;
        /// <summary>
        /// objects
        /// </summary>
        private Dictionary<string, object> objects;
        /// <summary>
        /// data
        /// </summary>
        private Dictionary<string, string> data;
        /// <summary>
        /// resources
        /// </summary>
        private Dictionary<string, object> resources;
        /// <summary>
        /// references
        /// </summary>
        private Dictionary<string, object> references;
        /// <summary>
        /// version
        /// </summary>
        private System.Version version;

        /// <summary>
        /// Text form of the version, kept beside Version. The two are set independently, and
        /// nothing here keeps them in step.
        /// </summary>
        private string versionName;

        /// <summary>
        /// REXContextProduct()
        /// </summary>
        public REXContextProduct()
        {

        }

        /// <summary>
        /// The source's References, Objects, Data and Resources must all be non-null, because the
        /// Dictionary copy constructor throws ArgumentNullException on null. An instance made with
        /// the empty constructor and left unfilled therefore cannot be copied.
        /// </summary>
        public REXContextProduct(REXContextProduct contextProduct)
        {
            this.Type = contextProduct.Type;
            // New dictionaries with the same entries, so values such as referenced objects are
            // shared with the source rather than duplicated.
            this.References = new Dictionary<string, object>(contextProduct.References);
            this.Objects = new Dictionary<string, object>(contextProduct.Objects);
            this.Data = new Dictionary<string, string>(contextProduct.Data);
            this.Resources = new Dictionary<string, object>(contextProduct.Resources);
            // The version is cloned only when the source has one; otherwise the copy's Version
            // stays null.
            if(contextProduct.Version != null)
                this.Version = (Version)contextProduct.Version.Clone();
            this.VersionName = contextProduct.VersionName;
        }

        /// <summary>
        /// Type
        /// </summary>
        public REXInterfaceType Type { get { return type; } set { type = value; } }
        /// <summary>
        /// Objects
        /// </summary>
        public Dictionary<string, object> Objects { get { return objects; } set { objects = value; } }
        /// <summary>
        /// Data
        /// </summary>
        public Dictionary<string, string> Data { get { return data; } set { data = value; } }
        /// <summary>
        /// Resources
        /// </summary>
        public Dictionary<string, object> Resources { get { return resources; } set { resources = value; } }
        /// <summary>
        /// References
        /// </summary>
        public Dictionary<string, object> References { get { return references; } set { references = value; } }
        /// <summary>
        /// Version
        /// </summary>
        public System.Version Version { get { return version; } set { version = value; } }
        /// <summary>
        /// version
        /// </summary>
        public string VersionName { get { return versionName; } set { versionName = value; } }
    }

    /// <summary>
    /// REXContextControl
    /// </summary>
    public class REXContextControl
    {
        /// <summary>
        /// engineVersion
        /// </summary>
        private string engineVersion;
        /// <summary>
        /// Parent
        /// </summary>
        private object parent;
        /// <summary>
        /// Units System
        /// </summary>
        private REXUnitsSystemType unitsSystem;
        /// <summary>
        /// Mode
        /// </summary>
        private REXMode mode;
        /// <summary>
        /// Control Mode
        /// </summary>
        private REXControlMode controlMode;
        /// <summary>
        /// References
        /// </summary>
        private Dictionary<string, object> references;

        /// <summary>
        /// Numeric language value held next to cultureInfoName. Nothing in this class relates the
        /// two, so callers must set both consistently.
        /// </summary>
        private int language;
        private string cultureInfoName;
        /// <summary>
        /// Presentation Technology
        /// </summary>
        private REXPresentationTechnologyType presentationTechnology;

        /// <summary>
        /// REXContextControl()
        /// </summary>
        public REXContextControl()
        {
        }

        /// <summary>
        /// REXContextControl()
        /// </summary>
        public REXContextControl(REXContextControl contextControl)
        {
            // Strings, the int language and the enum values are copied as values, so later changes
            // to the source's fields do not affect the copy.
            this.EngineVersion   = contextControl.EngineVersion;
            // The parent is passed by reference, so the copy and the source point at the same
            // parent object.
            this.Parent          = contextControl.Parent;
            this.Language        = contextControl.Language;
            this.CultureInfoName = contextControl.CultureInfoName;
            this.UnitsSystem     = contextControl.UnitsSystem;
            this.Mode            = contextControl.Mode;
            this.ControlMode     = contextControl.ControlMode;
            this.PresentationTechnology = contextControl.PresentationTechnology;
            // The source's References must be non-null, or this throws. The copy gets its own
            // dictionary whose values are shared with the source.
            this.References      = new Dictionary<string, object>(contextControl.References);
        }

        /// <summary>
        /// engineVersion
        /// </summary>
        public string EngineVersion { get { return engineVersion; } set { engineVersion = value; } }
        /// <summary>
        /// Parent
        /// </summary>
        public object Parent { get { return parent; } set { parent = value; } }
        /// <summary>
        /// Units System
        /// </summary>
        public REXUnitsSystemType UnitsSystem { get { return unitsSystem; } set { unitsSystem = value; } }
        /// <summary>
        /// Mode
        /// </summary>
        public REXMode Mode { get { return mode; } set { mode = value; } }
        /// <summary>
        /// Control Mode
        /// </summary>
        public REXControlMode ControlMode { get { return controlMode; } set { controlMode = value; } }
        /// <summary>
        /// References
        /// </summary>
        public Dictionary<string, object> References { get { return references; } set { references = value; } }
        /// <summary>
        /// Language
        /// </summary>
        public int Language { get { return language; } set { language = value; } }
        /// <summary>
        /// Culture Info Name
        /// </summary>
        public string CultureInfoName { get { return cultureInfoName; } set { cultureInfoName = value; } }
        /// <summary>
        /// Presentation Technology
        /// </summary>
        public REXPresentationTechnologyType PresentationTechnology { get { return presentationTechnology; } set { presentationTechnology = value; } }
    }

    /// <summary>
    /// REXContextEngine
    /// </summary>
    public class REXContextEngine
    {
        /// <summary>
        /// Preferences
        /// </summary>
        private IREXPreferences preferences;
        /// <summary>
        /// Units
        /// </summary>
        private IREXUnits units;
        /// <summary>
        /// System
        /// </summary>
        private IREXSystem system;
        /// <summary>
        /// Manager
        /// </summary>
        private IREXManager manager;
        /// <summary>
        /// References
        /// </summary>
        private Dictionary<string, object> references;

        /// <summary>
        /// REXContextEngine()
        /// </summary>
        public REXContextEngine()
        {

        }

        /// <summary>
        /// REXContextEngine()
        /// </summary>
        public REXContextEngine(REXContextEngine contextEngine)
        {
            // The service interfaces are shared, not duplicated, so state changed through one
            // context's services is seen through the other.
            this.Preferences = contextEngine.Preferences;
            this.Units = contextEngine.Units;
            this.System = contextEngine.System;
            this.Manager = contextEngine.Manager;
            // As in the other copy constructors, the source's References must be set. The new
            // dictionary separates the key sets only.
            this.References = new Dictionary<string, object>(contextEngine.References);
        }

        /// <summary>
        /// Preferences
        /// </summary>
        public IREXPreferences Preferences { get { return preferences; } set { preferences = value; } }
        /// <summary>
        /// Units
        /// </summary>
        public IREXUnits Units { get { return units; } set { units = value; } }
        /// <summary>
        /// System
        /// </summary>
        public IREXSystem System { get { return system; } set { system = value; } }
        /// <summary>
        /// Manager
        /// </summary>
        public IREXManager Manager { get { return manager; } set { manager = value; } }
        /// <summary>
        /// References
        /// </summary>
        public Dictionary<string, object> References { get { return references; } set { references = value; } }
    }
}
