// Stand-in for the Bentley ISM API (Bentley.Structural.Ism.Api_3_0): the model objects that
// Norbevia.Convert.ISM reads and writes (nodes, stories, materials, sections, members, supports,
// load cases and loads, grids). Each keeps what is set on it. The stand-in has no shadow (default)
// properties, so copying them changes nothing.
using System.Collections.Generic;

namespace Bentley.Structural.Ism.Api_3_0
{
    public interface IIsmObject
    {
        string Name { get; set; }
        string Id { get; }
        string ShortId { get; }
    }

    public interface IIsmPropertyHolder
    {
        object GetProperty(string name);
        void SetProperty(string name, object value);
        void CopyAllShadowProperties();
    }

    public interface IIsmAddinPropertyHolder
    {
        object GetCustomProperty(string name);
        void SetCustomProperty(string name, object value);
    }

    public interface IIsmNodeBoundaryCondition : IIsmObject { }

    public interface IIsmNode : IIsmObject, IIsmPropertyHolder, IIsmAddinPropertyHolder
    {
        IIsmPoint3D Location { get; set; }
    }

    public interface IIsmStory : IIsmObject
    {
        double? ReferenceElevation { get; set; }
    }

    public interface IIsmMaterial : IIsmObject { }
    public interface IIsmCurveMemberMaterial : IIsmObject { }
    public interface IIsmSurfaceMemberMaterial : IIsmObject { }

    public interface IIsmSteel : IIsmMaterial, IIsmCurveMemberMaterial, IIsmSurfaceMemberMaterial
    {
        double? ElasticModulus { get; set; }
        double? PoissonsRatio { get; set; }
        double? UnitMass { get; set; }
        double? ThermalExpansionCoefficient { get; set; }
    }

    public interface IIsmConcrete : IIsmMaterial, IIsmCurveMemberMaterial, IIsmSurfaceMemberMaterial
    {
        double? SpecifiedElasticModulus { get; set; }
        double? PoissonsRatio { get; set; }
        double? UnitMass { get; set; }
    }

    public interface IIsmSection : IIsmObject { }
    public interface IIsmTableSection : IIsmSection { }
    public interface IIsmParametricSection : IIsmSection { }

    public interface IIsmSpanningMember : IIsmObject { }

    public interface IIsmCurveMember : IIsmSpanningMember, IIsmPropertyHolder
    {
        IIsmCurve3D Location { get; set; }
        IIsmCurveMemberMaterial Material { get; set; }
        IIsmSection Section { get; set; }
        IsmSectionPlacementPoint? PlacementPoint { get; set; }
        IIsmPoint3D Orientation { get; set; }
        IsmCurveMemberUse Use { get; set; }
        bool MirrorShapeAboutYAxis { get; set; }
        void CopyShadowPlacementPointAndAdjustLocation();
        double? ReactionForceAtStart { get; set; }
        double? ReactionForceAtEnd { get; set; }
        double? ReactionMomentAtStart { get; set; }
        double? ReactionMomentAtEnd { get; set; }
    }

    public interface IIsmSurfaceMemberRegion
    {
        IIsmCurve3D Boundary { get; }
    }

    public interface IIsmSurfaceMember : IIsmSpanningMember
    {
        IIsmCurve3D Boundary { get; set; }
        IIsmSurfaceMemberMaterial Material { get; set; }
        IList<double> Thickness { get; set; }
        IList<double> Offset { get; set; }
        void SetUniformThickness(double thickness);
        void SetUniformOffset(double offset);
        IsmPlacementSurface PlacementSurface { get; set; }
        IsmSurfaceMemberUse Use { get; set; }
        IList<IIsmSurfaceMemberRegion> AllRegions { get; }
    }

    public interface IIsmPointSupport : IIsmObject
    {
        IIsmPoint3D Location { get; set; }
        bool? RAxisTranslationFixed { get; set; }
        bool? SAxisTranslationFixed { get; set; }
        bool? TAxisTranslationFixed { get; set; }
        bool? RAxisRotationFixed { get; set; }
        bool? SAxisRotationFixed { get; set; }
        bool? TAxisRotationFixed { get; set; }
        double? RAxisTranslationStiffness { get; set; }
        double? SAxisTranslationStiffness { get; set; }
        double? TAxisTranslationStiffness { get; set; }
        double? RAxisRotationStiffness { get; set; }
        double? SAxisRotationStiffness { get; set; }
        double? TAxisRotationStiffness { get; set; }
    }

    /// <summary>A load on a member.</summary>
    public interface IIsmLoad : IIsmObject
    {
        IIsmSpanningMember Member { get; }
    }

    public interface IIsmPointForceMemberLoad : IIsmLoad
    {
        IIsmPoint3D Location { get; set; }
        IIsmPoint3D Force { get; set; }
        IIsmPoint3D Moment { get; set; }
    }

    /// <summary>The stand-in's common part of curve and surface loads: where, and the force at its ends.</summary>
    public interface IIsmSpreadLoad : IIsmLoad
    {
        IIsmCurve3D Location { get; set; }
        IIsmPoint3D Force0 { get; set; }
        IIsmPoint3D Force1 { get; set; }
    }

    public interface IIsmCurveForceMemberLoad : IIsmSpreadLoad
    {
        IIsmPoint3D Moment0 { get; set; }
        IIsmPoint3D Moment1 { get; set; }
    }

    public interface IIsmSurfaceForceMemberLoad : IIsmSpreadLoad
    {
        IIsmPoint3D Force2 { get; set; }
        IIsmPoint3D ReferencePoint0 { get; set; }
        IIsmPoint3D ReferencePoint1 { get; set; }
        IIsmPoint3D ReferencePoint2 { get; set; }
    }

    public interface IIsmLoadCase : IIsmObject
    {
        IsmLoadCause LoadCause { get; set; }
        IsmAnalysisKind? AnalysisKind { get; set; }
        IList<IIsmLoad> Loads { get; }
        IIsmPointForceMemberLoad AddPointForce(IIsmSpanningMember member, string id);
        IIsmCurveForceMemberLoad AddCurveForce(IIsmSpanningMember member, string id);
        IIsmSurfaceForceMemberLoad AddSurfaceForce(IIsmSurfaceMember member, string id);
    }

    public interface IIsmCartesianGridLine : IIsmObject, IIsmPropertyHolder
    {
        double Coordinate { get; set; }
        double MinimumExtent { get; set; }
        double MaximumExtent { get; set; }
        bool StartBubble { get; set; }
        bool EndBubble { get; set; }
    }

    public interface IIsmCartesianGrid : IIsmObject
    {
        IIsmPoint3D Origin { get; set; }
        void SetRAxisSAxis(IIsmPoint3D rAxis, IIsmPoint3D sAxis);
        IIsmCartesianGridLine AddRGridLine(string id);
        IIsmCartesianGridLine AddSGridLine(string id);
    }

    /// <summary>Name, ids and the property bags every stand-in object keeps.</summary>
    internal class IsmObject : IIsmObject
    {
        private readonly Dictionary<string, object> properties = new Dictionary<string, object>();
        private readonly Dictionary<string, object> customProperties = new Dictionary<string, object>();

        public string Name { get; set; } = string.Empty;
        public string Id { get; internal set; }
        public string ShortId { get { return Id; } }

        public object GetProperty(string name)
        {
            object value;
            return properties.TryGetValue(name, out value) ? value : null;
        }

        public void SetProperty(string name, object value) { properties[name] = value; }

        public void CopyAllShadowProperties() { }

        public object GetCustomProperty(string name)
        {
            object value;
            return customProperties.TryGetValue(name, out value) ? value : null;
        }

        public void SetCustomProperty(string name, object value) { customProperties[name] = value; }
    }

    internal class Node : IsmObject, IIsmNode
    {
        public IIsmPoint3D Location { get; set; }
    }

    internal class Story : IsmObject, IIsmStory
    {
        public double? ReferenceElevation { get; set; }
    }

    internal class Steel : IsmObject, IIsmSteel
    {
        public double? ElasticModulus { get; set; }
        public double? PoissonsRatio { get; set; }
        public double? UnitMass { get; set; }
        public double? ThermalExpansionCoefficient { get; set; }
    }

    internal class Concrete : IsmObject, IIsmConcrete
    {
        public double? SpecifiedElasticModulus { get; set; }
        public double? PoissonsRatio { get; set; }
        public double? UnitMass { get; set; }
    }

    internal class TableSection : IsmObject, IIsmTableSection
    {
        public string Standard;
    }

    internal class ParametricSection : IsmObject, IIsmParametricSection
    {
        public IsmParametricShapeKind ShapeKind;
    }

    internal class CurveMember : IsmObject, IIsmCurveMember
    {
        public IIsmCurve3D Location { get; set; }
        public IIsmCurveMemberMaterial Material { get; set; }
        public IIsmSection Section { get; set; }
        public IsmSectionPlacementPoint? PlacementPoint { get; set; }
        public IIsmPoint3D Orientation { get; set; }
        public IsmCurveMemberUse Use { get; set; }
        public bool MirrorShapeAboutYAxis { get; set; }
        public void CopyShadowPlacementPointAndAdjustLocation() { }
        public double? ReactionForceAtStart { get; set; }
        public double? ReactionForceAtEnd { get; set; }
        public double? ReactionMomentAtStart { get; set; }
        public double? ReactionMomentAtEnd { get; set; }
    }

    internal class SurfaceMember : IsmObject, IIsmSurfaceMember, IIsmSurfaceMemberRegion
    {
        public IIsmCurve3D Boundary { get; set; }
        public IIsmSurfaceMemberMaterial Material { get; set; }
        public IList<double> Thickness { get; set; } = new List<double>();
        public IList<double> Offset { get; set; } = new List<double>();
        public IsmPlacementSurface PlacementSurface { get; set; }
        public IsmSurfaceMemberUse Use { get; set; }

        /// <summary>Sets every value the list holds.</summary>
        private static void Fill(IList<double> values, double value)
        {
            for (int i = 0; i < values.Count; i++)
                values[i] = value;
        }

        public void SetUniformThickness(double thickness) { Fill(Thickness, thickness); }

        public void SetUniformOffset(double offset) { Fill(Offset, offset); }

        /// <summary>The stand-in's surface members have one region: the whole boundary.</summary>
        public IList<IIsmSurfaceMemberRegion> AllRegions
        {
            get { return new List<IIsmSurfaceMemberRegion> { this }; }
        }
    }

    internal class PointSupport : IsmObject, IIsmPointSupport
    {
        public IIsmPoint3D Location { get; set; }
        public bool? RAxisTranslationFixed { get; set; }
        public bool? SAxisTranslationFixed { get; set; }
        public bool? TAxisTranslationFixed { get; set; }
        public bool? RAxisRotationFixed { get; set; }
        public bool? SAxisRotationFixed { get; set; }
        public bool? TAxisRotationFixed { get; set; }
        public double? RAxisTranslationStiffness { get; set; }
        public double? SAxisTranslationStiffness { get; set; }
        public double? TAxisTranslationStiffness { get; set; }
        public double? RAxisRotationStiffness { get; set; }
        public double? SAxisRotationStiffness { get; set; }
        public double? TAxisRotationStiffness { get; set; }
    }

    internal class MemberLoad : IsmObject
    {
        public IIsmSpanningMember Member { get; internal set; }
    }

    internal class PointForce : MemberLoad, IIsmPointForceMemberLoad
    {
        public IIsmPoint3D Location { get; set; }
        public IIsmPoint3D Force { get; set; }
        public IIsmPoint3D Moment { get; set; }
    }

    internal class SpreadLoad : MemberLoad
    {
        public IIsmCurve3D Location { get; set; }
        public IIsmPoint3D Force0 { get; set; }
        public IIsmPoint3D Force1 { get; set; }
    }

    internal class CurveForce : SpreadLoad, IIsmCurveForceMemberLoad
    {
        public IIsmPoint3D Moment0 { get; set; }
        public IIsmPoint3D Moment1 { get; set; }
    }

    internal class SurfaceForce : SpreadLoad, IIsmSurfaceForceMemberLoad
    {
        public IIsmPoint3D Force2 { get; set; }
        public IIsmPoint3D ReferencePoint0 { get; set; }
        public IIsmPoint3D ReferencePoint1 { get; set; }
        public IIsmPoint3D ReferencePoint2 { get; set; }
    }

    internal class LoadCase : IsmObject, IIsmLoadCase
    {
        private readonly List<IIsmLoad> loads = new List<IIsmLoad>();

        public IsmLoadCause LoadCause { get; set; }
        public IsmAnalysisKind? AnalysisKind { get; set; }
        public IList<IIsmLoad> Loads { get { return loads.AsReadOnly(); } }

        private T Add<T>(T load, string id) where T : MemberLoad, IIsmLoad
        {
            load.Id = id ?? (loads.Count + 1).ToString();
            loads.Add(load);
            return load;
        }

        public IIsmPointForceMemberLoad AddPointForce(IIsmSpanningMember member, string id)
        {
            return Add(new PointForce { Member = member }, id);
        }

        public IIsmCurveForceMemberLoad AddCurveForce(IIsmSpanningMember member, string id)
        {
            return Add(new CurveForce { Member = member }, id);
        }

        public IIsmSurfaceForceMemberLoad AddSurfaceForce(IIsmSurfaceMember member, string id)
        {
            return Add(new SurfaceForce { Member = member }, id);
        }
    }

    internal class CartesianGridLine : IsmObject, IIsmCartesianGridLine
    {
        public double Coordinate { get; set; }
        public double MinimumExtent { get; set; }
        public double MaximumExtent { get; set; }
        public bool StartBubble { get; set; }
        public bool EndBubble { get; set; }
    }

    internal class CartesianGrid : IsmObject, IIsmCartesianGrid
    {
        public readonly List<IIsmCartesianGridLine> RLines = new List<IIsmCartesianGridLine>();
        public readonly List<IIsmCartesianGridLine> SLines = new List<IIsmCartesianGridLine>();
        public IIsmPoint3D RAxis, SAxis;

        public IIsmPoint3D Origin { get; set; }

        public void SetRAxisSAxis(IIsmPoint3D rAxis, IIsmPoint3D sAxis) { RAxis = rAxis; SAxis = sAxis; }

        private static IIsmCartesianGridLine Add(List<IIsmCartesianGridLine> lines, string id)
        {
            CartesianGridLine line = new CartesianGridLine { Id = id ?? (lines.Count + 1).ToString() };
            lines.Add(line);
            return line;
        }

        public IIsmCartesianGridLine AddRGridLine(string id) { return Add(RLines, id); }

        public IIsmCartesianGridLine AddSGridLine(string id) { return Add(SLines, id); }
    }
}
