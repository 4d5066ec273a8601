using System.Collections.Generic;
using REX.Common.UiAddin;

namespace Autodesk.REX.Framework
{
    /// <summary>
    /// Foundation DMU Data
    /// </summary>
    public class REXDMUData
    {
        /// <summary>
        /// global
        /// </summary>
        public bool Global;
        /// <summary>
        /// Modules are on?
        /// </summary>
        public Dictionary<string, bool> Modules;
    }

    /// <summary>
    /// REXRegional
    /// </summary>
    public class REXRegional
    {
        /// <summary>
        /// Name
        /// </summary>
        public string Name { get { return name; } set { name = value; } }

        /// <summary>
        /// name
        /// </summary>
        private string name;

        /// <summary>
        /// Country
        /// </summary>
        public string Country { get { return country; } set { country = value; } }

        /// <summary>
        /// country
        /// </summary>
        private string country;

        /// <summary>
        /// Language
        /// </summary>
        public string Language { get { return language; } set { language = value; } }

        /// <summary>
        /// language
        /// </summary>
        private string language;

        /// <summary>
        /// CountryCode
        /// </summary>
        public long CountryCode { get { return countryCode; } set { countryCode = value; } }

        /// <summary>
        /// countryCode
        /// </summary>
        private long countryCode;

        /// <summary>
        /// LCID
        /// </summary>
        public long LCID { get { return lCID; } set { lCID = value; } }

        /// <summary>
        /// lCID
        /// </summary>
        private long lCID;

        /// <summary>
        /// Supported
        /// </summary>
        public bool Supported { get { return supported; } set { supported = value; } }

        /// <summary>
        /// supported
        /// </summary>
        private bool supported;
    }

    /// <summary>
    /// REXSettings
    /// </summary>
    public class REXSettings
    {
        /// <summary>
        /// Languages
        /// </summary>
        public List<string> Languages { get { return languages; } set { languages = value; } }

        /// <summary>
        /// Languages
        /// </summary>
        private List<string> languages = new List<string>();

        /// <summary>
        /// Regional Settings
        /// </summary>
        public List<REXRegional> Regionals { get { return regionals; } set { regionals = value; } }

        /// <summary>
        /// Regionals
        /// </summary>
        private List<REXRegional> regionals = new List<REXRegional>();
    }
}
