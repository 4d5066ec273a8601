// Stand-in for the Tekla Structures Open API (Tekla.Structures.Analysis): the host program can't be
// had here. Analysis models, their nodes, parts, bars, areas, node links, load groups and decomposed
// loads, stored in Host. A caller fills a model with Insert(); the selectors return what it holds.
// Enumerated codes that TSCommon only converts to its own enums are plain ints here.
using System;
using System.Collections;
using System.Collections.Generic;
using Tekla.Structures.Geometry3d;

namespace Tekla.Structures.Analysis
{
    /// <summary>
    /// Keeps every inserted analysis object in one list on Host, which Insert, Select and Modify
    /// all work on; only Insert checks that a model is open. Select and Modify look for a stored
    /// object of exactly the same runtime type and model name whose key matches. For most kinds the
    /// key is the ID, for parts it is PartID, and for models the name alone is enough. Select
    /// copies each settable public property from the stored object, so reference values end up
    /// shared, and a model's Select then gathers that model's nodes and parts. Modify puts this
    /// instance in the stored object's place in the list. GetAllObjectsWithType picks a type from a
    /// table by the enum's position, so the table and the enum must stay in the same order.
    /// </summary>
    public class Analysis
    {
        /// <summary>True while a model is open.</summary>
        public bool GetConnectionStatus()
        {
            return Host.IsOpen;
        }

        public AnalysisObjectSelector GetAnalysisObjectSelector()
        {
            return new AnalysisObjectSelector();
        }
    }

    public class AnalysisObjectSelector
    {
        private static readonly Type[] kinds =
        {
            typeof(AnalysisNodeLink), typeof(AnalysisLoadGroup), typeof(AnalysisDecomposedMemberLoad),
            typeof(AnalysisDecomposedNodeLoad), typeof(AnalysisDecomposedAreaLoad)
        };

        public AnalysisObjectEnumerator GetAnalysisModels()
        {
            return Of(typeof(AnalysisModel), null);
        }

        public AnalysisObjectEnumerator GetAllObjectsWithType(AnalysisObject.AnalysisObjectEnum type, string modelName)
        {
            return Of(kinds[(int)type], modelName);
        }

        /// <summary>Stored objects of a kind, of one analysis model (or of all when the name is null).</summary>
        internal static AnalysisObjectEnumerator Of(Type kind, string modelName)
        {
            var found = new AnalysisObjectEnumerator();
            foreach (AnalysisObject obj in Host.AnalysisObjects)
            {
                if (kind.IsInstanceOfType(obj) && (modelName == null || obj.AnalysisModelName == modelName))
                    found.Add(obj);
            }
            return found;
        }
    }

    public class AnalysisObjectEnumerator : IEnumerable
    {
        private readonly ArrayList items = new ArrayList();

        public bool SelectInstances { get; set; }

        internal void Add(AnalysisObject item)
        {
            items.Add(item);
        }

        public IEnumerator GetEnumerator()
        {
            return items.GetEnumerator();
        }
    }

    public class AnalysisObject
    {
        public enum AnalysisObjectEnum
        {
            NODE_LINK,
            ANALYSIS_LOADGROUP,
            DECOMPOSED_MEMBER_LOAD,
            DECOMPOSED_NODE_LOAD,
            DECOMPOSED_AREA_LOAD
        }

        public Identifier ID { get; set; } = new Identifier();

        public string AnalysisModelName { get; set; }

        /// <summary>Stores the object in the open model; an ID of 0 is replaced by a new one.</summary>
        public bool Insert()
        {
            if (!Host.IsOpen)
                return false;
            ID = Host.Assign(ID);
            Host.AnalysisObjects.Add(this);
            return true;
        }

        /// <summary>Reads the stored object of the same kind, model and key into this one.</summary>
        public virtual bool Select()
        {
            AnalysisObject stored = Find();
            if (stored == null)
                return false;
            foreach (var property in GetType().GetProperties())
            {
                if (property.GetSetMethod() != null)
                    property.SetValue(this, property.GetValue(stored));
            }
            return true;
        }

        /// <summary>Writes this object over the stored one of the same kind, model and key.</summary>
        public bool Modify()
        {
            AnalysisObject stored = Find();
            if (stored == null)
                return false;
            Host.AnalysisObjects[Host.AnalysisObjects.IndexOf(stored)] = this;
            return true;
        }

        protected virtual bool SameKey(AnalysisObject stored)
        {
            return stored.ID.ID == ID.ID;
        }

        private AnalysisObject Find()
        {
            return Host.AnalysisObjects.Find(o => o.GetType() == GetType() && o.AnalysisModelName == AnalysisModelName && SameKey(o));
        }
    }

    /// <summary>An analysis model, found by its name; Select() gathers its nodes and parts.</summary>
    public class AnalysisModel : AnalysisObject
    {
        public AnalysisObjectEnumerator AnalysisNodes { get; private set; } = new AnalysisObjectEnumerator();

        public AnalysisObjectEnumerator AnalysisParts { get; private set; } = new AnalysisObjectEnumerator();

        protected override bool SameKey(AnalysisObject stored)
        {
            return true;
        }

        public override bool Select()
        {
            if (!base.Select())
                return false;
            AnalysisNodes = AnalysisObjectSelector.Of(typeof(AnalysisNode), AnalysisModelName);
            AnalysisParts = AnalysisObjectSelector.Of(typeof(AnalysisPart), AnalysisModelName);
            return true;
        }
    }

    public class AnalysisLabel
    {
        public int Number { get; set; }
    }

    public class AnalysisSupport
    {
        public enum SupportEnum { FREE, FIXED }

        /// <summary>Ux, Uy, Uz, Rx, Ry, Rz.</summary>
        public SupportEnum[] Support { get; } = new SupportEnum[6];
    }

    public class AnalysisNode : AnalysisObject
    {
        public Vector Position { get; set; } = new Vector();
        public AnalysisLabel Label { get; set; } = new AnalysisLabel();
        public AnalysisSupport Support { get; set; } = new AnalysisSupport();
    }

    public class AnalysisPosition
    {
        public AnalysisNode Node { get; set; }
    }

    public class AnalysisConnectivity
    {
        public enum ConnectivityEnum { RIGID = 1, SPRING = 2 }

        /// <summary>Ux, Uy, Uz, Rx, Ry, Rz; rigid until set.</summary>
        public ConnectivityEnum[] Connectivity { get; } =
        {
            ConnectivityEnum.RIGID, ConnectivityEnum.RIGID, ConnectivityEnum.RIGID,
            ConnectivityEnum.RIGID, ConnectivityEnum.RIGID, ConnectivityEnum.RIGID
        };

        public double[] Spring { get; } = new double[6];
    }

    public class AnalysisBarCondition
    {
        public AnalysisConnectivity Connectivity { get; set; } = new AnalysisConnectivity();
    }

    public class AnalysisPartBarAttributes
    {
        public AnalysisBarCondition BarStartCondition { get; set; } = new AnalysisBarCondition();
        public AnalysisBarCondition BarEndCondition { get; set; } = new AnalysisBarCondition();
    }

    public class AnalysisMaterial
    {
        public enum MaterialTypeEnum { CONCRETE, FOUNDATION_SOIL, STEEL }

        public Identifier ID { get; set; } = new Identifier();
        public string Name { get; set; } = "";
        public double Density { get; set; }
        public double PoissonsRatio { get; set; }
        public double ThermalDilatation { get; set; }
        public double ModulusOfElasticity { get; set; }
        public MaterialTypeEnum MaterialType { get; set; }
    }

    public class AnalysisSubSection
    {
        public enum AnalysisSubSectionTypeEnum
        {
            Box, Circle, DblTapered, DoubleTee, HSection, LSection, Lip, Tapered, Tubular,
            RectangleHS, CircleHS, NonStandard, LLSection, LRSection, CCSection
        }

        public AnalysisSubSectionTypeEnum Type { get; set; }
        public double H { get; set; }
        public double B { get; set; }
        public double B1 { get; set; }
        public double TW { get; set; }
        public double TF { get; set; }
        public double R1 { get; set; }
        public double R2 { get; set; }
    }

    public class AnalysisCrossSection
    {
        public Identifier ID { get; set; } = new Identifier();
        public string Name { get; set; } = "";
        public List<AnalysisSubSection> AnalysisSubSections { get; } = new List<AnalysisSubSection>();
        public double A { get; set; }
        public double Avy { get; set; }
        public double Avz { get; set; }
        public double G { get; set; }
        public double It { get; set; }
        public double Iyy { get; set; }
        public double Izz { get; set; }
    }

    public class AnalysisMember
    {
        public Identifier ID { get; set; } = new Identifier();
        public AnalysisLabel Label { get; set; } = new AnalysisLabel();
    }

    /// <summary>Member i of a bar runs from position i to position i + 1.</summary>
    public class AnalysisBar
    {
        public List<AnalysisPosition> Positions { get; } = new List<AnalysisPosition>();
        public List<AnalysisMember> Members { get; } = new List<AnalysisMember>();
        public int AnalysisType { get; set; }
        public AnalysisCrossSection ProfileStart { get; set; } = new AnalysisCrossSection();
    }

    public class AnalysisAreaPolygon
    {
        public List<AnalysisPosition> Positions { get; } = new List<AnalysisPosition>();
    }

    public class AnalysisArea
    {
        public Identifier ID { get; set; } = new Identifier();
        public AnalysisLabel Label { get; set; } = new AnalysisLabel();
        public int AnalysisType { get; set; }
        public double Thickness { get; set; }
        public AnalysisAreaPolygon Area { get; set; } = new AnalysisAreaPolygon();
        public List<AnalysisAreaPolygon> AreaHoles { get; } = new List<AnalysisAreaPolygon>();
    }

    /// <summary>An analysis part, found by the identifier of its model part (PartID).</summary>
    public class AnalysisPart : AnalysisObject
    {
        public Identifier PartID { get; set; } = new Identifier();
        public List<AnalysisBar> AnalysisBars { get; set; } = new List<AnalysisBar>();
        public List<AnalysisArea> AnalysisAreas { get; set; } = new List<AnalysisArea>();
        public AnalysisPartBarAttributes AnalysisPartBarAttributes { get; set; } = new AnalysisPartBarAttributes();
        public AnalysisMaterial Material { get; set; } = new AnalysisMaterial();
        public Vector UpDirection { get; set; } = new Vector();

        public List<AnalysisBar> GetAnalysisBars()
        {
            return AnalysisBars;
        }

        protected override bool SameKey(AnalysisObject stored)
        {
            return ((AnalysisPart)stored).PartID.ID == PartID.ID;
        }
    }

    public class AnalysisNodeLink : AnalysisObject
    {
        public AnalysisNode StartNode { get; set; }
        public AnalysisNode EndNode { get; set; }
        public AnalysisConnectivity StartConnectivity { get; set; } = new AnalysisConnectivity();
        public AnalysisConnectivity EndConnectivity { get; set; } = new AnalysisConnectivity();
    }

    public class AnalysisLoadGroup : AnalysisObject
    {
        public string Name { get; set; } = "";
        public int Type { get; set; }
        public int Direction { get; set; }
        public bool Compatible { get; set; }
        public bool Incompatible { get; set; }
        public Identifier LoadGroupID { get; set; } = new Identifier();
    }

    /// <summary>A load on one object (ObjectAttachedToID) of a load group (ModelLoadGroupID).</summary>
    public class AnalysisDecomposedLoad : AnalysisObject
    {
        public Identifier ObjectAttachedToID { get; set; } = new Identifier();
        public Identifier ModelLoadGroupID { get; set; } = new Identifier();
    }

    public class AnalysisDecomposedMemberLoad : AnalysisDecomposedLoad
    {
        public int CSCode { get; set; }
        public int AnalysisLoadType { get; set; }
        public double StartDistance { get; set; }
        public double EndDistance { get; set; }
        public double StartValue { get; set; }
        public double EndValue { get; set; }
    }

    public class AnalysisDecomposedNodeLoad : AnalysisDecomposedLoad
    {
        public Vector F { get; set; } = new Vector();
        public Vector M { get; set; } = new Vector();
    }

    public class AnalysisDecomposedAreaLoad : AnalysisDecomposedLoad
    {
        public int Direction { get; set; }
        public List<double> Magnitudes { get; } = new List<double>();
        public List<Point> Positions { get; } = new List<Point>();
    }
}
