// Stand-in for the Bentley ISM API (Bentley.Structural.Ism.Api_3_0): the ISM host (Structural
// Synchronizer) can't be had here. The entry point reports the stand-in as installed and hands out
// an API whose models live in memory. A repository is kept in memory under its full path for as long
// as the process runs: writing one stores the model, reading it returns that model. The *WithUi
// calls show nothing and do what the *WithoutUi calls do; the model filter is not applied.
using System;
using System.Collections.Generic;
using System.IO;

namespace Bentley.Structural.Ism.Api_3_0
{
    public static class IsmEntryPoint
    {
        private static string startedVersion;

        public static bool IsIsmInstalled()
        {
            return true;
        }

        public static void BackgroundStartup(string versionName)
        {
            startedVersion = versionName;
        }

        public static IIsmApi GetIsmApi()
        {
            if (startedVersion == null)
                throw new InvalidOperationException("BackgroundStartup has not been called.");
            return new IsmApi();
        }
    }

    public interface IIsmApi
    {
        void ClearCaches();
        IIsmModel CreateModel();
        bool CreateRepositoryWithUi(string repositoryPath, IIsmModel model, string productVersionName);
        void CreateRepositoryWithoutUi(string repositoryPath, IIsmModel model, string historyMessage);
        IIsmModel ReadRepositoryWithUi(string repositoryPath, string modelFilterPath, string modelFilterClassName,
            string productVersionName, string minimumProductVersionName);
        IIsmModel ReadRepositoryWithoutUi(string repositoryPath, string modelFilterPath, string modelFilterClassName,
            string productVersionName);
        IIsmPoint3D NewPoint3D(double x, double y, double z);
        IIsmCurve3D NewClosedPolyline3D(IIsmPoint3D[] points);
        void SetApiUnits(IsmLengthUnit length, IsmForceUnit force, IsmMassUnit mass, IsmAngleUnit angle,
            IsmTemperatureUnit temperature);
        void SetUserUnits(IsmUserUnits units);
        void SetApplicationName(string name);
    }

    internal class IsmApi : IIsmApi
    {
        private static readonly Dictionary<string, IIsmModel> repositories = new Dictionary<string, IIsmModel>();

        /// <summary>The stand-in caches nothing.</summary>
        public void ClearCaches() { }

        public IIsmModel CreateModel() { return new Model(); }

        public bool CreateRepositoryWithUi(string repositoryPath, IIsmModel model, string productVersionName)
        {
            CreateRepositoryWithoutUi(repositoryPath, model, null);
            return true;
        }

        public void CreateRepositoryWithoutUi(string repositoryPath, IIsmModel model, string historyMessage)
        {
            repositories[Path.GetFullPath(repositoryPath)] = model;
        }

        public IIsmModel ReadRepositoryWithUi(string repositoryPath, string modelFilterPath, string modelFilterClassName,
            string productVersionName, string minimumProductVersionName)
        {
            return ReadRepositoryWithoutUi(repositoryPath, modelFilterPath, modelFilterClassName, productVersionName);
        }

        public IIsmModel ReadRepositoryWithoutUi(string repositoryPath, string modelFilterPath, string modelFilterClassName,
            string productVersionName)
        {
            IIsmModel model;
            if (repositories.TryGetValue(Path.GetFullPath(repositoryPath), out model))
                return model;
            throw new FileNotFoundException("No ISM repository at this path.", repositoryPath);
        }

        public IIsmPoint3D NewPoint3D(double x, double y, double z) { return new Point3D(x, y, z); }

        public IIsmCurve3D NewClosedPolyline3D(IIsmPoint3D[] points) { return new ClosedPolyline3D(points); }

        public void SetApiUnits(IsmLengthUnit length, IsmForceUnit force, IsmMassUnit mass, IsmAngleUnit angle,
            IsmTemperatureUnit temperature) { }

        public void SetUserUnits(IsmUserUnits units) { }

        public void SetApplicationName(string name) { }
    }
}
