// Stand-in for the Bentley ISM API (Bentley.Structural.Ism.Api_3_0): an in-memory ISM model. It
// stores what is added and returns it from its Get.../Find... members. An object added without an
// id gets the next number of its kind ("1", "2", ...); a section's id is its name.
using System.Collections.Generic;

namespace Bentley.Structural.Ism.Api_3_0
{
    public interface IIsmModel
    {
        IIsmNode AddNode(string id);
        IIsmStory AddStory(string id);
        IIsmSteel AddSteel(string id);
        IIsmConcrete AddConcrete(string id);
        IIsmTableSection AddTableSection(string standard, string name);
        IIsmParametricSection AddParametricSection(string name, IsmParametricShapeKind shape);
        IIsmCurveMember AddCurveMember(string id);
        IIsmSurfaceMember AddSurfaceMember(string id);
        IIsmPointSupport AddPointSupport(string id);
        IIsmLoadCase AddLoadCase(string id);
        IIsmCartesianGrid AddCartesianGrid(string id);

        IIsmNode FindNode(string id);
        IIsmLoadCase FindLoadCase(string id);
        IIsmCurveMember FindCurveMember(string id);

        IList<IIsmSteel> GetSteels();
        IList<IIsmConcrete> GetConcretes();
        IList<IIsmStory> GetStories();
        IList<IIsmTableSection> GetTableSections();
        IList<IIsmParametricSection> GetParametricSections();
        IList<IIsmCurveMember> GetCurveMembers();
        IList<IIsmSurfaceMember> GetSurfaceMembers();
    }

    internal class Model : IIsmModel
    {
        private readonly List<IIsmNode> nodes = new List<IIsmNode>();
        private readonly List<IIsmStory> stories = new List<IIsmStory>();
        private readonly List<IIsmSteel> steels = new List<IIsmSteel>();
        private readonly List<IIsmConcrete> concretes = new List<IIsmConcrete>();
        private readonly List<IIsmTableSection> tableSections = new List<IIsmTableSection>();
        private readonly List<IIsmParametricSection> parametricSections = new List<IIsmParametricSection>();
        private readonly List<IIsmCurveMember> curveMembers = new List<IIsmCurveMember>();
        private readonly List<IIsmSurfaceMember> surfaceMembers = new List<IIsmSurfaceMember>();
        private readonly List<IIsmPointSupport> pointSupports = new List<IIsmPointSupport>();
        private readonly List<IIsmLoadCase> loadCases = new List<IIsmLoadCase>();
        private readonly List<IIsmCartesianGrid> grids = new List<IIsmCartesianGrid>();

        private static TImpl Add<TItem, TImpl>(List<TItem> list, TImpl item, string id)
            where TImpl : IsmObject, TItem
        {
            item.Id = id ?? (list.Count + 1).ToString();
            list.Add(item);
            return item;
        }

        private static T Find<T>(List<T> list, string id) where T : IIsmObject
        {
            return list.Find(o => o.Id == id);
        }

        public IIsmNode AddNode(string id) { return Add(nodes, new Node(), id); }
        public IIsmStory AddStory(string id) { return Add(stories, new Story(), id); }
        public IIsmSteel AddSteel(string id) { return Add(steels, new Steel(), id); }
        public IIsmConcrete AddConcrete(string id) { return Add(concretes, new Concrete(), id); }
        public IIsmCurveMember AddCurveMember(string id) { return Add(curveMembers, new CurveMember(), id); }
        public IIsmSurfaceMember AddSurfaceMember(string id) { return Add(surfaceMembers, new SurfaceMember(), id); }
        public IIsmPointSupport AddPointSupport(string id) { return Add(pointSupports, new PointSupport(), id); }
        public IIsmLoadCase AddLoadCase(string id) { return Add(loadCases, new LoadCase(), id); }
        public IIsmCartesianGrid AddCartesianGrid(string id) { return Add(grids, new CartesianGrid(), id); }

        public IIsmTableSection AddTableSection(string standard, string name)
        {
            return Add(tableSections, new TableSection { Name = name, Standard = standard }, name);
        }

        public IIsmParametricSection AddParametricSection(string name, IsmParametricShapeKind shape)
        {
            return Add(parametricSections, new ParametricSection { Name = name, ShapeKind = shape }, name);
        }

        public IIsmNode FindNode(string id) { return Find(nodes, id); }
        public IIsmLoadCase FindLoadCase(string id) { return Find(loadCases, id); }
        public IIsmCurveMember FindCurveMember(string id) { return Find(curveMembers, id); }

        public IList<IIsmSteel> GetSteels() { return steels.AsReadOnly(); }
        public IList<IIsmConcrete> GetConcretes() { return concretes.AsReadOnly(); }
        public IList<IIsmStory> GetStories() { return stories.AsReadOnly(); }
        public IList<IIsmTableSection> GetTableSections() { return tableSections.AsReadOnly(); }
        public IList<IIsmParametricSection> GetParametricSections() { return parametricSections.AsReadOnly(); }
        public IList<IIsmCurveMember> GetCurveMembers() { return curveMembers.AsReadOnly(); }
        public IList<IIsmSurfaceMember> GetSurfaceMembers() { return surfaceMembers.AsReadOnly(); }
    }
}
