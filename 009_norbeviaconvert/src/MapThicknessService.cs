using Norbevia.DataBase.Jalnodex;
using norbevia.util;

namespace norbevia.convert
{
    /// <summary>
    /// Thickness name maps and DBs, one pair for slabs and one for walls; the bool of each call
    /// picks the slab pair (true) or the wall pair (false). Files start empty when missing.
    /// </summary>
    public class MapThicknessService
    {
        private static MapThicknessService instance = new MapThicknessService();

        private readonly NameMap slabMap = new NameMap();
        private readonly NameMap wallMap = new NameMap();
        private readonly DataDB<Thickness> slabDB = new DataDB<Thickness>(t => new Thickness(t));
        private readonly DataDB<Thickness> wallDB = new DataDB<Thickness>(t => new Thickness(t));
        private string slabMapFileName;
        private string wallMapFileName;

        private MapThicknessService()
        {
        }

        public static MapThicknessService INST
        {
            get { return instance; }
        }

        public string SlabMapFileName
        {
            get { return slabMapFileName ?? AppPathService.INST.DefaultPdmsSlabThicknessMapFile; }
            set { slabMapFileName = value; }
        }

        public string WallMapFileName
        {
            get { return wallMapFileName ?? AppPathService.INST.DefaultPdmsWallThicknessMapFile; }
            set { wallMapFileName = value; }
        }

        /// <summary>
        /// The DB files are the ones AppPathService names (.mdb); the data is kept in the .xml
        /// beside each.
        /// </summary>
        public void LoadNorbeviaDataDB()
        {
            slabDB.Load(AppPathService.INST.DefaultSlabThickDBFile);
            wallDB.Load(AppPathService.INST.DefaultWallThickDBFile);
        }

        public void SaveNorbeviaDataDB()
        {
            slabDB.Save(AppPathService.INST.DefaultSlabThickDBFile);
            wallDB.Save(AppPathService.INST.DefaultWallThickDBFile);
        }

        public void LoadNameMap()
        {
            slabMap.Load(SlabMapFileName);
            wallMap.Load(WallMapFileName);
        }

        public void SaveNameMap()
        {
            slabMap.Save(SlabMapFileName);
            wallMap.Save(WallMapFileName);
        }

        public bool ExitDataDB(string norbeviaName, bool isSlab)
        {
            return (isSlab ? slabDB : wallDB).Exists(norbeviaName);
        }

        public void AddDataDB(string norbeviaName, Thickness thickness, bool isSlab)
        {
            (isSlab ? slabDB : wallDB).Add(norbeviaName, thickness);
        }

        public void AddNameMap(string mapName, string norbeviaName, bool isSlab)
        {
            (isSlab ? slabMap : wallMap).Add(string.Empty, mapName, norbeviaName);
        }

        /// <summary>
        /// "" when the name is not mapped.
        /// </summary>
        public string FindMapName(string norbeviaName, bool isSlab)
        {
            return (isSlab ? slabMap : wallMap).FindMapName(string.Empty, norbeviaName);
        }
    }
}
