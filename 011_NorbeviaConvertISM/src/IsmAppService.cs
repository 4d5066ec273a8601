/*
 * Keeps one shared ISM API connection for the process through a lazily created instance. Startup
 * must come first: it marks the service as started and launches ISM in the background for the
 * given version. The IsmApi property fetches the API on first use, sets its units and caches it.
 * Shutdown clears its caches and resets the cached API and the started flag, so Startup can run
 * again.
 */
using System;
using norbevia.util;
using Bentley.Structural.Ism.Api_3_0;

namespace Norbevia.Convert.ISM
{
    public class IsmAppService
    {
        #region Singleton
        private static IsmAppService _intance = null;

        private IsmAppService(){ }

        public static IsmAppService INST
        {
            get
            {
                if (_intance == null)
                {
                    _intance = new IsmAppService();
                }
                return _intance;
            }
        }
        #endregion
        /// <summary>
        /// Null until IsmApi is first read after Startup; Shutdown sets it back to null.
        /// </summary>
        private IIsmApi s_ismApi;

        public void Shutdown()
        {
            // Acts only once the API has been fetched; the flag is reset even when clearing caches
            // throws, because the reset comes after the catch.
            if (StartupInvoked && s_ismApi != null)
            {
                try
                {
                    s_ismApi.ClearCaches();
                    s_ismApi = null;
                }
                catch (Exception e)
                {
                    LogService l = new LogService("BackgroundIsmStartup");
                    l.Error(e);
                }
                StartupInvoked = false;
            }
        }

        public void Startup(string versionName)
        {
            // Further calls do nothing while the service is marked as started.
            if (!StartupInvoked)
            {
                StartupInvoked = true;
                if (s_ismApi != null)
                {
                    throw new InvalidOperationException("Startup called 2 times without a Shutdown between");
                }
                if (!IsmEntryPoint.IsIsmInstalled())
                {
                    throw new Exception("Compatible Structural Synchronizer version is not installed.");
                }
                Environment.SetEnvironmentVariable("ISM3_DONT_REQUIRE_DOTNET4", "TRUE");
                IsmEntryPoint.BackgroundStartup(versionName);
            }
        }

        public IIsmApi IsmApi
        {
            get
            {
                if (!StartupInvoked )
                {
                    throw new InvalidOperationException("Startup needs to be called before IsmApi");
                }
                if (s_ismApi == null)
                {
                    // Fetched once per start; the API units are then set to metres, newtons,
                    // kilograms, radians and kelvin.
                    var ismApi = IsmEntryPoint.GetIsmApi();
                    // Ism Units
                    ismApi.SetApiUnits(IsmLengthUnit.IsmLUnit_Meter, IsmForceUnit.IsmFUnit_Newton, IsmMassUnit.IsmMUnit_Kilogram, IsmAngleUnit.IsmAUnit_Radians, IsmTemperatureUnit.IsmTUnit_Kelvin);
                    // If setting the user units or the application name fails, the error is
                    // ignored and the API is still cached.
                    try
                    {
                        ismApi.SetUserUnits(IsmUserUnits.IsmUserUnits_Cm_N);
                        ismApi.SetApplicationName("rst_advanced_sample_project.ism.dgn");
                    } catch (Exception)
                    {
                    }

                    s_ismApi = ismApi;
                }
                return s_ismApi;
            }
        }

        /// <summary>
        /// Set by Startup and cleared by Shutdown; IsmApi throws while it is false.
        /// </summary>
        public bool StartupInvoked { get; private set; } = false;
    }
}
