// Stand-in for the drawing engine's interop interfaces that 025's VDrawI5 copies lack (document, figures, tables,
// command, printer). Compiled into 025's assembly so that they meet the copies there. Object returns the code
// assigns to engine types are typed dynamic, as the engine's embedded interop types gave them.
using System.Collections;

namespace VDrawI5
{
    public interface vdPrimary
    {
        string Handle { get; }
        bool Deleted { get; set; }
    }

    public interface vdFigure : vdPrimary
    {
        dynamic WrapperObject { get; }
        string Type { get; }
        string LayerName { get; set; }
        vdColor PenColor { get; }
        VdConstPen PenStyle { get; set; }
        VdConstLineWeight LineWeight { get; set; }
        double LineTypeScale { get; set; }
        double PenWidth { get; set; }
        string ToolTip { get; set; }
        string Label { get; set; }
        VdConstHighLight HighLight { get; set; }
        bool Visible { get; set; }
        bool ShowGrips { get; set; }
        object ExtrusionVector { get; set; }
        vdXProperties XProperties { get; }
        object Grips { get; }
        void Invalidate();
        void Update();
        object Copy();
        vdFigure[] Explode(bool KeepEntity);
        double[] GetBoundingBox();
        void Move(object from, object to);
        void Rotate(object basePoint, double rad);
        void Scale(object basePoint, double factor);
        object IntersectWith(vdFigure other, VdConstInters option);
        void MoveGripPointsAt(int[] indexes, double dx, double dy, double dz);
    }

    public interface vdLine : vdFigure
    {
        object StartPoint { get; set; }
        object EndPoint { get; set; }
    }

    public interface vdPolyline : vdFigure
    {
        int GetNumVerticies();
        object GetVertexAt(int index);
        void RemoveVertex(int index);
        void AppendVertex(object points);
        double GetBulge(int index);
        void SetBulge(int index, double bulge);
        VdConstSplineFlag SPlineFlag { get; set; }
        VdConstPlineFlag flag { get; set; }
        VdConstFill FillMode { get; set; }
        bool Union(vdFigure other);
    }

    public interface vdEllipse : vdFigure
    {
        object CenterPoint { get; set; }
        double MajorLength { get; set; }
        double MinorLength { get; set; }
        double MajorAngle { get; set; }
        double StartAngle { get; set; }
        double EndAngle { get; set; }
        VdConstFill FillMode { get; set; }
    }

    public interface vdRect : vdFigure
    {
        object InsertionPoint { get; set; }
        double Width { get; set; }
        double Height { get; set; }
        double Rotation { get; set; }
        VdConstFill FillMode { get; set; }
    }

    public interface vdInsert : vdFigure
    {
        string BlockName { get; set; }
        object InsertionPoint { get; set; }
        double Rotation { get; set; }
        double Xscale { get; set; }
        double Yscale { get; set; }
        double Zscale { get; set; }
        int GetNumOfAttributes();
        string GetAttribTagItem(short index);
        string GetAttribValue(string tag);
        bool SetAttribValue(string tag, string value);
    }

    public interface vdEntities : IEnumerable
    {
        dynamic WrapperObject { get; }
        vdFigure Start { get; }
        vdFigure Next { get; }
        vdFigure Last { get; }
        vdFigure Previous { get; }
        bool AddItem(vdFigure fig);
        bool RemoveItem(vdFigure fig);
        void EraseAll();
        bool MoveAfter(vdFigure fig, vdFigure after);
        bool MoveBefore(vdFigure fig, vdFigure before);
        vdLine AddLine(object p1, object p2);
        vdArc AddArc(object center, double radius, double startAngle, double endAngle);
        vdCircle AddCircle(object center, double radius);
        vdRect AddRect(object insertion, double width, double height);
        vdEllipse AddEllipse(object center, double majorLength, double minorLength);
        vdPolyline AddPolyLine(object points);
        vdText AddText(string text, object insertion, double height);
        vdDimension AddDimAligned(object p1, object p2, object linePosition);
        vdDimension AddDimAngular(object center, object p1, object p2, object linePosition);
        vdDimension AddDimDiameter(object p1, object p2);
        vdDimension AddDimRadial(object center, object p);
        vdDimension AddDimRotated(object p1, object p2, object linePosition, double rotation);
        vdInsert InsertBlock(object insertion, string blockName, double xScale, double yScale, double rotation);
    }

    public interface vdLayer : vdPrimary
    {
        dynamic WrapperObject { get; }
        string LayerName { get; set; }
        vdColor PenColor { get; }
        VdConstPen PenStyle { get; set; }
        VdConstLineWeight LineWeight { get; set; }
        bool Lock { get; set; }
        bool Frozen { get; set; }
    }

    public interface vdLayers : IEnumerable
    {
        vdLayer Start { get; }
        vdLayer Next { get; }
        vdLayer Add(string name);
        vdLayer FindName(string name);
        bool RemoveItem(vdLayer layer);
    }

    public interface vdLayout : vdPrimary
    {
        string Name { get; }
        vdEntities Entities { get; }
        void TransPoint(ref object point, int from, int to);
    }

    public interface vdLayouts : IEnumerable
    {
        vdLayout Start { get; }
        vdLayout Next { get; }
        vdLayout Add(string name);
        vdLayout FindName(string name);
        bool RemoveItem(vdLayout layout);
    }

    public interface vdHatchPattern : vdPrimary
    {
        dynamic WrapperObject { get; }
        void RemoveAllLines();
        void AddLineDefinition(double angle, double originX, double originY, double offsetX, double offsetY, double[] dashes);
    }

    public interface vdHatchPatterns : IEnumerable
    {
        vdHatchPattern Add(string name);
        vdHatchPattern FindName(string name);
    }

    public interface vdImageDef : vdPrimary
    {
        dynamic WrapperObject { get; }
    }

    public interface vdImages : IEnumerable
    {
        vdImageDef FindName(string name);
    }

    /// <summary>Which figures a filtered selection takes: by type names and layer names (null for any).</summary>
    public interface vdFilterObject { }

    public interface vdmatrix { }

    public interface vdModel
    {
        vdColor BkColorEx { get; }
    }

    public interface vdPrinter
    {
        string PrinterName { get; set; }
        int Resolution { get; set; }
        int ActivePaperHeight { get; set; }
        int ActivePaperWidth { get; set; }
        void PrintExtends();
        void PrintScaleToFit();
        void PrintOut();
        void Preview();
    }

    public interface vdRender
    {
        double PixelSize { get; }
        void PixelToView(int x, int y, ref double vx, ref double vy);
        void ViewToPixel(double vx, double vy, ref int x, ref int y);
    }

    public interface vdCommand
    {
        int OpenLoops { get; }
        void RegenAll();
        void Cancel();
        bool CmdWriteBlock(string blockName, object basePoint, string fileName);
        bool UCSWorld();
        void Zoom(string type, object para1, object para2);
        void View3D(string view);
        bool Undo(string mode);
        bool Redo();
        bool CmdDim(VdConstDimType type, object points, object linePosition, double rotation);
        bool CmdSelect(string para);
        bool CmdInsert(string blockName, object insertion, double xScale, double yScale, double rotation);
        bool CmdArc(object p1, object p2, object p3, object p4);
        bool CmdCircle(object center, object radius);
        bool CmdErase(string para);
        bool CmdCopy(vdSelection sel, object from, object to);
        bool CmdMove(vdSelection sel, object from, object to);
        bool CmdRotate(vdSelection sel, object basePoint, string angle);
        bool CmdMirror(vdSelection sel, object p1, object p2, string para);
        bool CmdTrim(vdSelection bounds, object[] paras);
        bool CmdExtend(vdSelection bounds, string para);
        bool CmdFillet(object[] first, object[] second);
        bool CmdClipCut(object selection);
        bool CmdClipCopy(object selection);
        bool CmdClipPaste(object basePoint);
    }

    public interface vdDocument
    {
        dynamic WrapperObject { get; }
        string FileName { get; }
        bool Save();
        bool SaveAs(string fileName, VdConstFileVer version);
        int SaveToCompressMemory(out object buffer);
        bool CreateFromCompressMemory(byte[] buffer, int size);
        void Purge(string className);
        void GarbageCollector();
        void ClearUndoMem();
        vdPrinter Printer { get; }
        vdModel Model { get; }
        vdEntities Entities { get; }
        vdLayers Layers { get; }
        dynamic TextStyles { get; }
        vdDimstyles DimStyles { get; }
        vdBlocks Blocks { get; }
        vdLayouts LayOuts { get; }
        vdSelections Selections { get; }
        vdHatchPatterns HatchPatterns { get; }
        vdImages Images { get; }
        string ActiveLayer { get; set; }
        string ActiveTextStyle { get; set; }
        string ActiveDimStyle { get; set; }
        vdColor ActiveColor { get; }
        vdLayout ActiveLayOut { get; set; }
        object Limits { get; set; }
        double ViewSize { get; set; }
        VdConstDrawMode View3DMode { get; set; }
        VdConstLunits Lunits { get; set; }
        VdConstAunits Aunits { get; set; }
        short Luprec { get; set; }
        short Auprec { get; set; }
        void SetSnapSpace(double dx, double dy);
        void GetSnapSpace(ref double dx, ref double dy);
        void SetGridSpace(double dx, double dy);
        void GetGridSpace(ref double dx, ref double dy);
        VdConstLWDisplay LineWeightDisplay { get; set; }
        string SupportPath { get; set; }
        int OsnapMode { get; set; }
        bool SnapMode { get; set; }
        bool GridMode { get; set; }
        bool OrthoMode { get; set; }
        bool PolarTrack { get; set; }
        double PolarTrackAngle { get; set; }
        double OriginX { get; set; }
        double OriginY { get; set; }
        bool MirrorText { get; set; }
        double Angbase { get; set; }
        VdConstAngDir Angdir { get; set; }
        vdPrimary GetFromHandle(string handle);
        vdFigure GetEntityFromPOINT(object point);
        bool GetGripFromPOINT(object point, out vdFigure figure, out short gripIndex);
        void GetMouseOverEntity(object point, ref vdFigure figure, ref vdFigure subFigure, ref vdmatrix matrix);
        double[] GetBoundExtends();
    }
}
