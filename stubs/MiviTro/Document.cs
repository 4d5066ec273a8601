// Stand-in for the drawing engine's document (MiviTro.Professional.vdObjects.vdDocument): the tables, the model and
// layout figures, groups and a handle table; Save/Open keep the whole document in a file of this stand-in's own
// (a gzip-compressed serialized object graph).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.IO.Compression;
using System.Reflection;
using System.Runtime.Serialization.Formatters.Binary;
using MiviTro.Professional.vdCollections;
using MiviTro.Professional.vdPrimaries;

namespace MiviTro.Professional.vdObjects
{
    [Serializable]
    public class vdDocument : IvdDocument
    {
        private ulong mNextHandle = 1;
        private Dictionary<ulong, vdObject> mHandles = new Dictionary<ulong, vdObject>();
        public vdTable<vdLayer> Layers = new vdTable<vdLayer>();
        public vdTable<vdTextstyle> TextStyles = new vdTable<vdTextstyle>();
        public vdTable<vdDimstyle> DimStyles = new vdTable<vdDimstyle>();
        public vdTable<vdBlock> Blocks = new vdTable<vdBlock>();
        public vdTable<vdLayout> LayOuts = new vdTable<vdLayout>();
        public vdTable<vdHatchPattern> HatchPatterns = new vdTable<vdHatchPattern>();
        public vdTable<vdImageDef> Images = new vdTable<vdImageDef>();
        public vdGroups Groups { get; private set; } = new vdGroups();
        public vdLayout Model;
        public vdLayout ActiveLayOut { get; set; }
        public vdLayer ActiveLayer;
        public vdTextstyle ActiveTextStyle;
        public vdDimstyle ActiveDimStyle;
        public bool OsnapModePreserve { get; set; }
        [NonSerialized] public string FileName = "";

        /// <summary>An empty document: layer "0", styles "Standard", the Model layout.</summary>
        public vdDocument()
        {
            ActiveLayer = AddTableItem(Layers, new vdLayer { Name = "0" });
            ActiveTextStyle = AddTableItem(TextStyles, new vdTextstyle { Name = "Standard" });
            ActiveDimStyle = AddTableItem(DimStyles, new vdDimstyle { Name = "Standard" });
            Model = AddTableItem(LayOuts, new vdLayout { Name = "Model" });
            ActiveLayOut = Model;
        }

        public vdEntities Entities { get { return Model.Entities; } }

        public T AddTableItem<T>(vdTable<T> table, T item) where T : vdNamedPrimary
        {
            Register(item);
            table.Add(item);
            vdBlock block = item as vdBlock;
            if (block != null) block.Entities.Owner = this;
            vdLayout layout = item as vdLayout;
            if (layout != null) layout.Entities.Owner = this;
            return item;
        }

        /// <summary>Gives the object the next handle (once) and the defaults a new figure takes from the document.</summary>
        public void Register(vdObject obj)
        {
            if (obj.Handle == null) obj.Handle = new vdHandle(mNextHandle++);
            mHandles[obj.Handle.Value] = obj;
            vdFigure fig = obj as vdFigure;
            if (fig != null && fig.Layer == null) fig.Layer = ActiveLayer;
            vdFigures.vdText text = obj as vdFigures.vdText;
            if (text != null && text.Style == null) text.Style = ActiveTextStyle;
            vdFigures.vdDimension dim = obj as vdFigures.vdDimension;
            if (dim != null && dim.Style == null) dim.Style = ActiveDimStyle;
        }

        public vdObject FindFromHandle(string hex)
        {
            ulong h;
            vdObject o;
            if (hex == null || !ulong.TryParse(hex, NumberStyles.AllowHexSpecifier, CultureInfo.InvariantCulture, out h)) return null;
            return mHandles.TryGetValue(h, out o) ? o : null;
        }

        /// <summary>Drops from the handle table the objects that were removed from every collection.</summary>
        public void Purge()
        {
            List<ulong> dead = new List<ulong>();
            foreach (KeyValuePair<ulong, vdObject> kv in mHandles)
                if (kv.Value is vdPrimary && ((vdPrimary)kv.Value).Deleted) dead.Add(kv.Key);
            foreach (ulong h in dead) mHandles.Remove(h);
        }

        public byte[] SaveToMemory()
        {
            using (MemoryStream ms = new MemoryStream())
            {
                using (GZipStream gz = new GZipStream(ms, CompressionMode.Compress, true)) new BinaryFormatter().Serialize(gz, this);
                return ms.ToArray();
            }
        }

        public bool LoadFromMemory(byte[] data)
        {
            vdDocument d;
            try
            {
                using (GZipStream gz = new GZipStream(new MemoryStream(data), CompressionMode.Decompress)) d = new BinaryFormatter().Deserialize(gz) as vdDocument;
            }
            catch (Exception) { return false; }
            if (d == null) return false;
            foreach (FieldInfo f in Fields()) f.SetValue(this, f.GetValue(d));
            foreach (vdLayout l in LayOuts) l.Entities.Owner = this;
            foreach (vdBlock b in Blocks) b.Entities.Owner = this;
            return true;
        }

        /// <summary>
        /// Open reads only the gzip-compressed object graph that SaveAs writes, so any other file
        /// returns false. That includes a DXF drawing, which the library's Open reads.
        /// </summary>
        public bool Open(string fileName)
        {
            if (!File.Exists(fileName) || !LoadFromMemory(File.ReadAllBytes(fileName))) return false;
            FileName = fileName;
            return true;
        }

        /// <summary>
        /// The extension of fileName is ignored here and the same serialized graph is always
        /// written. The library's SaveAs chooses the file format from the extension.
        /// </summary>
        public bool SaveAs(string fileName)
        {
            try { File.WriteAllBytes(fileName, SaveToMemory()); }
            catch (Exception) { return false; }
            FileName = fileName;
            return true;
        }

        private static IEnumerable<FieldInfo> Fields()
        {
            foreach (FieldInfo f in typeof(vdDocument).GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic))
                if (!f.IsNotSerialized) yield return f;
        }
    }
}
