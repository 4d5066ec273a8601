/*
 * Checks the shared AppPathService singleton in two ways. The first test checks that a LogService
 * error line reaches log/norbevia.log under the base directory. The second checks that backup and
 * data paths resolve, and are created, under an AppPath set to a fresh temp folder. It then sets
 * AppPath back to null.
 */
using System;
using System.IO;
using norbevia.util;
using Xunit;

namespace norbevia.util.Tests
{
    public class UtilTests
    {
        [Fact]
        public void LogServiceWritesWhereTheShippedConfigSays()
        {
            // Reading a path starts the service, which configures logging from Data/log4net.config.
            string data = AppPathService.INST.DataPath;
            Assert.True(File.Exists(Path.Combine(data, "log4net.config")));

            string marker = "marker-" + Guid.NewGuid().ToString("N");
            new LogService(typeof(UtilTests)).Error(marker);

            string log = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "log", "norbevia.log");
            // FileShare.ReadWrite lets the file be read while the logger may still hold it open
            // for writing.
            using (var reader = new StreamReader(new FileStream(log, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)))
            {
                Assert.Contains("ERROR norbevia.util.Tests.UtilTests - " + marker, reader.ReadToEnd());
            }
        }

        [Fact]
        public void FoldersAreCreatedUnderTheAppPath()
        {
            string root = Path.Combine(Path.GetTempPath(), "app-" + Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
            try
            {
                AppPathService.INST.AppPath = root;
                string backup = AppPathService.INST.GetBackupPath("/ZONE/A");
                // Slashes in the zone name become dashes, so "/ZONE/A" gives the folder "-ZONE-A",
                // and the returned path ends with a separator.
                Assert.Equal(Path.Combine(root, "BackUp", "-ZONE-A") + Path.DirectorySeparatorChar, backup);
                Assert.True(Directory.Exists(backup));
                Assert.Equal(Path.Combine(root, "Data", "S2kMaterial.map"), AppPathService.INST.DefaultS2kMaterialMapFile);
                Assert.True(Directory.Exists(Path.Combine(root, "Data")));
            }
            finally
            {
                AppPathService.INST.AppPath = null;
                Directory.Delete(root, true);
            }
        }
    }
}
