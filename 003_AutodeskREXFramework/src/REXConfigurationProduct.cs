using System;
using REX.Common.UiAddin;

namespace Autodesk.REX.Framework
{
    /// <summary>
    /// REXConfigurationProduct
    /// </summary>
    public class REXConfigurationProduct
    {
        /// <summary>
        /// Name
        /// </summary>
        public string Name;
        /// <summary>
        /// Version
        /// </summary>
        public string Version;

        /// <summary>
        /// Versions
        /// </summary>
        public string Versions;
        /// <summary>
        /// Connection
        /// </summary>
        public string Connection;

        /// <summary>
        /// Platform
        /// </summary>
        public string Platform;
        /// <summary>
        /// ProgId
        /// </summary>
        public string ProgId;
    }
}
