using System;
using System.Collections.Generic;
using Norbevia.DataBase.Jalnodex;
using norbevia.util;

namespace norbevia.convert
{
    /// <summary>
    /// A name map (other program's name to Jalnodex name) and a data DB (Jalnodex objects by
    /// name), each loaded from and saved to its file. Both start empty when their file is missing.
    /// </summary>
    public abstract class MapDataService<T> where T : IJalnodexObject
    {
        internal readonly NameMap nameMap = new NameMap();
        internal readonly DataDB<T> dataDB;
        private readonly Func<T, string> nameOf;
        private string mapFileName;

        protected MapDataService(Func<T, T> copy, Func<T, string> nameOf)
        {
            dataDB = new DataDB<T>(copy);
            this.nameOf = nameOf;
        }

        protected abstract string DefaultMapFileName { get; }

        /// <summary>
        /// The DB file as AppPathService names it (.mdb); the data is kept in the .xml beside it.
        /// </summary>
        protected abstract string DataDBFileName { get; }

        /// <summary>
        /// The name map file; until set, the one AppPathService names for this kind.
        /// </summary>
        public string MapFileName
        {
            get { return mapFileName ?? DefaultMapFileName; }
            set { mapFileName = value; }
        }

        public void LoadNorbeviaDataDB()
        {
            dataDB.Load(DataDBFileName);
        }

        public void SaveNorbeviaDataDB()
        {
            dataDB.Save(DataDBFileName);
        }

        public void LoadNameMap()
        {
            nameMap.Load(MapFileName);
        }

        public void SaveNameMap()
        {
            nameMap.Save(MapFileName);
        }

        public bool ExitDataDB(string norbeviaName)
        {
            return dataDB.Exists(norbeviaName);
        }

        public void AddDataDB(T data)
        {
            dataDB.Add(nameOf(data), data);
        }

        public T FindDataByNorbeviaName(string norbeviaName)
        {
            return dataDB.Find(norbeviaName);
        }

        /// <summary>
        /// The DB object that the other program's name is mapped to, or null.
        /// </summary>
        public T FindDataByMapName(string mapName)
        {
            return dataDB.Find(nameMap.FindNorbeviaName(null, mapName));
        }

        /// <summary>
        /// Every name of the data DB with the other program's name mapped to it ("" if none).
        /// </summary>
        public Dictionary<string, string> GetNorbeviaMaps()
        {
            Dictionary<string, string> maps = new Dictionary<string, string>();
            foreach (string name in dataDB.Names)
            {
                maps.Add(name, nameMap.FindMapName(null, name));
            }
            return maps;
        }
    }

    public class MapMaterialService : MapDataService<Material>
    {
        private static MapMaterialService instance = new MapMaterialService();

        private MapMaterialService()
            : base(m => new Material(m), m => m.strName)
        {
        }

        public static MapMaterialService INST
        {
            get { return instance; }
        }

        protected override string DefaultMapFileName
        {
            get { return AppPathService.INST.DefaultPdmsMaterialMapFile; }
        }

        protected override string DataDBFileName
        {
            get { return AppPathService.INST.DefaultMaterialDBFile; }
        }

        public void AddNameMap(string mapName, string norbeviaName)
        {
            nameMap.Add(string.Empty, mapName, norbeviaName);
        }

        /// <summary>
        /// "" when the name is not mapped; likewise FindMapName.
        /// </summary>
        public string FindNorbeviaName(string mapName)
        {
            return nameMap.FindNorbeviaName(string.Empty, mapName);
        }

        public string FindMapName(string norbeviaName)
        {
            return nameMap.FindMapName(string.Empty, norbeviaName);
        }
    }

    /// <summary>
    /// Section names are mapped per element type; a lookup for a type with no entry of its own
    /// (or for UNDEFINED/General) takes the entry of any type.
    /// </summary>
    public class MapSectionService : MapDataService<Section>
    {
        private static MapSectionService instance = new MapSectionService();

        protected MapSectionService()
            : base(s => new Section(s), s => s.strFullName)
        {
        }

        public static MapSectionService INST
        {
            get { return instance; }
        }

        protected override string DefaultMapFileName
        {
            get { return AppPathService.INST.DefaultPdmsSectionMapFile; }
        }

        protected override string DataDBFileName
        {
            get { return AppPathService.INST.DefaultSectionDBFile; }
        }

        public void AddNameMap(string mapName, string norbeviaName, ElementType elemType)
        {
            nameMap.Add(elemType.ToString(), mapName, norbeviaName);
        }

        public string FindNorbeviaName(string mapName, ElementType elemType)
        {
            return nameMap.FindNorbeviaName(elemType.ToString(), mapName);
        }

        public string FindMapName(string norbeviaName, ElementType elemType)
        {
            return nameMap.FindMapName(elemType.ToString(), norbeviaName);
        }
    }

    /// <summary>
    /// A section map and DB of their own, read from MapSectionService's default files.
    /// </summary>
    public class MapParamSectionService : MapSectionService
    {
        private static MapParamSectionService instance = new MapParamSectionService();

        private MapParamSectionService()
        {
        }

        public static new MapParamSectionService INST
        {
            get { return instance; }
        }

        public List<string> GetNorbeviaNameList()
        {
            return new List<string>(dataDB.Names);
        }
    }
}
