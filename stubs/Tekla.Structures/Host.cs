// Stand-in for the Tekla Structures Open API (Tekla.Structures, .Geometry3d): the host program can't
// be had here. Host plays the running program: one open model, kept in memory, that Model and
// Analysis objects read and write, and that a caller opens and fills.
using System.Collections;
using System.Collections.Generic;
using ModelObject = Tekla.Structures.Model.ModelObject;
using AnalysisObject = Tekla.Structures.Analysis.AnalysisObject;

namespace Tekla.Structures
{
    public class Identifier
    {
        public int ID { get; set; }

        public Identifier() { }

        public Identifier(int id) { ID = id; }
    }

    /// <summary>
    /// The open model: model objects by identifier and the analysis objects (analysis models,
    /// nodes, parts, node links, load groups, loads) in insert order. Close() drops everything.
    /// </summary>
    public static class Host
    {
        private static int nextId = 1;

        internal static readonly Dictionary<int, ModelObject> ModelObjects = new Dictionary<int, ModelObject>();
        internal static readonly List<AnalysisObject> AnalysisObjects = new List<AnalysisObject>();

        public static bool IsOpen { get; private set; }

        /// <summary>Objects handed to the UI selector by its last Select call.</summary>
        public static ArrayList Selected { get; internal set; } = new ArrayList();

        public static int Commits { get; internal set; }

        public static IEnumerable<ModelObject> Objects { get { return ModelObjects.Values; } }

        public static void Open()
        {
            Close();
            IsOpen = true;
        }

        public static void Close()
        {
            IsOpen = false;
            ModelObjects.Clear();
            AnalysisObjects.Clear();
            Selected = new ArrayList();
            Commits = 0;
            nextId = 1;
        }

        /// <summary>Keeps a caller-given identifier, or gives a new one when it is 0.</summary>
        internal static Identifier Assign(Identifier id)
        {
            if (id == null || id.ID == 0)
                return new Identifier(nextId++);
            if (id.ID >= nextId)
                nextId = id.ID + 1;
            return id;
        }
    }
}

namespace Tekla.Structures.Geometry3d
{
    public class Point
    {
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }

        public Point() { }

        public Point(double x, double y, double z)
        {
            X = x;
            Y = y;
            Z = z;
        }
    }

    public class Vector : Point
    {
    }
}
