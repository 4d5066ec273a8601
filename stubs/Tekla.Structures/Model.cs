// Stand-in for the Tekla Structures Open API (Tekla.Structures.Model, .Model.UI): the host program
// can't be had here. The physical model objects that TSCommon reads and writes, stored in Host.
using System.Collections;
using System.Collections.Generic;

namespace Tekla.Structures.Model
{
    public class Model
    {
        public ModelObjectSelector GetModelObjectSelector()
        {
            return new ModelObjectSelector();
        }

        /// <summary>The stored object with this identifier, or null.</summary>
        public ModelObject SelectModelObject(Identifier id)
        {
            ModelObject obj;
            return Host.ModelObjects.TryGetValue(id.ID, out obj) ? obj : null;
        }

        /// <summary>
        /// Insert and Modify already write the stored objects in this stub, so a commit only counts
        /// the call; in Tekla Structures, Open API changes reach the model views only on
        /// CommitChanges.
        /// </summary>
        public bool CommitChanges()
        {
            if (!Host.IsOpen)
                return false;
            Host.Commits++;
            return true;
        }
    }

    public class ModelObjectSelector
    {
        public ModelObjectEnumerator GetAllObjects()
        {
            return new ModelObjectEnumerator(Host.ModelObjects.Values);
        }
    }

    public class ModelObjectEnumerator
    {
        private readonly List<ModelObject> items;
        private int index = -1;

        internal ModelObjectEnumerator(IEnumerable<ModelObject> objects)
        {
            items = new List<ModelObject>(objects);
        }

        /// <summary>
        /// This stub ignores the flag and always yields the full stored objects; in the Tekla Open
        /// API, false makes the enumerator skip reading object properties.
        /// </summary>
        public bool SelectInstances { get; set; }

        public ModelObject Current
        {
            get { return index >= 0 && index < items.Count ? items[index] : null; }
        }

        public bool MoveNext()
        {
            return ++index < items.Count;
        }
    }

    public abstract class ModelObject
    {
        public Identifier Identifier { get; set; } = new Identifier();

        /// <summary>Stores the object in the open model under a new identifier.</summary>
        public bool Insert()
        {
            if (!Host.IsOpen)
                return false;
            Identifier = Host.Assign(null);
            Host.ModelObjects[Identifier.ID] = this;
            return true;
        }

        /// <summary>Writes the object over the stored one with the same identifier.</summary>
        public bool Modify()
        {
            if (!Host.IsOpen || !Host.ModelObjects.ContainsKey(Identifier.ID))
                return false;
            Host.ModelObjects[Identifier.ID] = this;
            return true;
        }
    }

    public class GridPlane : ModelObject { }

    public class HierarchicDefinition : ModelObject { }

    public class HierarchicObject : ModelObject { }

    public class Assembly : ModelObject { }

    public class Profile
    {
        public string ProfileString { get; set; } = "";
    }

    public class Material
    {
        public string MaterialString { get; set; } = "";
    }

    public class Offset
    {
        public double Dx { get; set; }
        public double Dy { get; set; }
        public double Dz { get; set; }
    }

    public class Position
    {
        public enum DepthEnum { MIDDLE, FRONT, BEHIND }

        public enum PlaneEnum { MIDDLE, LEFT, RIGHT }

        public enum RotationEnum { FRONT, TOP, BACK, BELOW }

        public DepthEnum Depth { get; set; }
        public PlaneEnum Plane { get; set; }
        public RotationEnum Rotation { get; set; }
        public double RotationOffset { get; set; }
        public double DepthOffset { get; set; }
    }

    public abstract class Part : ModelObject
    {
        public Position Position { get; set; } = new Position();
        public Profile Profile { get; set; } = new Profile();
        public Material Material { get; set; } = new Material();
    }

    public class Beam : Part
    {
        public Geometry3d.Point StartPoint { get; set; } = new Geometry3d.Point();
        public Geometry3d.Point EndPoint { get; set; } = new Geometry3d.Point();
        public Offset StartPointOffset { get; set; } = new Offset();
        public Offset EndPointOffset { get; set; } = new Offset();
    }
}

namespace Tekla.Structures.Model.UI
{
    public class ModelObjectSelector
    {
        /// <summary>Selects the given objects in the open model (kept in Host.Selected).</summary>
        public bool Select(ArrayList objects)
        {
            if (!Host.IsOpen)
                return false;
            Host.Selected = new ArrayList(objects);
            return true;
        }
    }
}
