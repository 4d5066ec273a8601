using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Xml.Serialization;
using Norbevia.DataBase.Jalnodex;

namespace norbevia.convert
{
    /// <summary>
    /// Name map between the other program's names and the Jalnodex names. Each entry has a
    /// category (e.g. the element type of a section map, empty for materials). In the file an entry
    /// is one line: category, other name and Jalnodex name separated by tabs.
    /// </summary>
    internal class NameMap
    {
        private readonly List<string[]> entries = new List<string[]>();

        /// <summary>
        /// Replaces the entry of the same category and other name.
        /// </summary>
        public void Add(string category, string mapName, string norbeviaName)
        {
            entries.RemoveAll(e => e[0] == category && e[1] == mapName);
            entries.Add(new string[] { category, mapName, norbeviaName });
        }

        public string FindNorbeviaName(string category, string mapName)
        {
            return Find(category, 1, mapName, 2);
        }

        public string FindMapName(string category, string norbeviaName)
        {
            return Find(category, 2, norbeviaName, 1);
        }

        /// <summary>
        /// An entry of the category wins; else the first entry of any category; else "".
        /// </summary>
        private string Find(string category, int keyField, string key, int valueField)
        {
            string[] any = null;
            foreach (string[] entry in entries)
            {
                if (entry[keyField] != key)
                    continue;
                if (entry[0] == category)
                    return entry[valueField];
                if (any == null)
                    any = entry;
            }
            return any == null ? string.Empty : any[valueField];
        }

        /// <summary>
        /// A missing file leaves the map empty.
        /// </summary>
        public void Load(string file)
        {
            entries.Clear();
            if (!File.Exists(file))
                return;
            foreach (string line in File.ReadAllLines(file, Encoding.UTF8))
            {
                string[] fields = line.Split('\t');
                if (fields.Length >= 3)
                    entries.Add(new string[] { fields[0], fields[1], fields[2] });
            }
        }

        public void Save(string file)
        {
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)));
            List<string> lines = entries.ConvertAll(e => string.Join("\t", e));
            File.WriteAllLines(file, lines.ToArray(), Encoding.UTF8);
        }
    }

    /// <summary>
    /// One stored object of a data DB file and the name it is stored under.
    /// </summary>
    public class DataDBRecord<T>
    {
        public string Name;
        public T Item;
    }

    /// <summary>
    /// Jalnodex objects (materials, sections, thicknesses) by name. The program names an Access
    /// file (.mdb) for each DB; the objects are kept as XML in a file of the same name beside it.
    /// </summary>
    internal class DataDB<T> where T : IJalnodexObject
    {
        private readonly SortedDictionary<string, T> items = new SortedDictionary<string, T>(StringComparer.Ordinal);
        private readonly Func<T, T> copy;

        public DataDB(Func<T, T> copy)
        {
            this.copy = copy;
        }

        public ICollection<string> Names
        {
            get { return items.Keys; }
        }

        public bool Exists(string name)
        {
            return name != null && items.ContainsKey(name);
        }

        /// <summary>
        /// Keeps a copy without the model's ID, replacing one of the same name.
        /// </summary>
        public void Add(string name, T item)
        {
            T stored = copy(item);
            stored.ID = 0;
            items[name] = stored;
        }

        /// <summary>
        /// A copy of the stored object, or null.
        /// </summary>
        public T Find(string name)
        {
            T item;
            if (name == null || !items.TryGetValue(name, out item))
                return null;
            return copy(item);
        }

        public static string StoreFile(string dbFile)
        {
            return Path.ChangeExtension(dbFile, ".xml");
        }

        /// <summary>
        /// A missing file leaves the DB empty.
        /// </summary>
        public void Load(string dbFile)
        {
            items.Clear();
            string file = StoreFile(dbFile);
            if (!File.Exists(file))
                return;
            using (FileStream stream = File.OpenRead(file))
            {
                List<DataDBRecord<T>> records = (List<DataDBRecord<T>>)new XmlSerializer(typeof(List<DataDBRecord<T>>)).Deserialize(stream);
                foreach (DataDBRecord<T> record in records)
                    items[record.Name] = record.Item;
            }
        }

        public void Save(string dbFile)
        {
            string file = StoreFile(dbFile);
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(file)));
            List<DataDBRecord<T>> records = new List<DataDBRecord<T>>();
            foreach (KeyValuePair<string, T> pair in items)
                records.Add(new DataDBRecord<T> { Name = pair.Key, Item = pair.Value });
            using (FileStream stream = File.Create(file))
            {
                new XmlSerializer(typeof(List<DataDBRecord<T>>)).Serialize(stream, records);
            }
        }
    }
}
