/*
 * Wraps a drawing control, reached through CVDFUtil.PVDFCtrl(), in one class of plain methods that
 * turn CVDFPoint values into the control's point objects and back. The methods cover interactive
 * point, distance, angle and entity prompts, coordinate transforms, zoom, drawing and editing
 * commands, undo grouping, and document settings such as snap, grid, ortho and angle direction.
 * Commands that create an entity return the integer ID of the document's last entity after the
 * command succeeds, or 0 if it fails. Commands that act on a named selection return false when
 * that name is not found. The undo methods switch the control's DisableUndoWrite flag around each
 * call, so StartUndo must come before EndUndo.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Microsoft.CSharp;
using System.Windows.Forms;
using MiviTro.Geometry;
using MiviTro.Professional.vdPrimaries;
using MiviTro.Professional.vdCollections;
using MiviTro.Professional.vdFigures;
using MiviTro.Professional.vdObjects;
using MiviTro.Actions;
using MiviTro.Professional.Constants;
using static System.Windows.Forms.DataFormats;
using System.Runtime.CompilerServices;
using MiviTro.Professional.ComponentOthers;
using MiviTro.Professional.CommandLines;
using vDrawUICtrl;
using MiviTro.Geometry;
using MiviTro.Professional.vdFigures;
using MiviTro.Render;

namespace vDrawUICtrl
{
    public class CVDFOperator
    {
        /// <summary>
        /// Source of the control; every method calls PVDFCtrl() on each use rather than keeping the
        /// control in a field.
        /// </summary>
        CVDFUtil m_pUtil; 
        /// <summary>
        /// Mouse state exposed through MouseInfo; it is created by Initial and can be replaced
        /// through the property setter.
        /// </summary>
        CVDrawMouseData m_MouseInfo;

        /// <summary>
        /// pUtil is stored before Initial runs, and MouseInfo is ready as soon as the constructor
        /// returns.
        /// </summary>
        public CVDFOperator(CVDFUtil pUtil)
        {
            m_pUtil = pUtil;
            Initial();
        }

        /// <summary>
        /// Calling this again replaces the current mouse data with a fresh CVDrawMouseData,
        /// dropping whatever the old instance held.
        /// </summary>
        public void Initial()
        {
            m_MouseInfo = new CVDrawMouseData();
        }

        /// <summary>
        /// Reads the OpenLoops count from the control's command action and passes it through
        /// unchanged.
        /// </summary>
        public int GetLoops()
        {
            int nLoops = m_pUtil.PVDFCtrl().CommandAction.OpenLoops;
            return nLoops;
        }

        /// <summary>
        /// The ref string carries the prompt result back, and the bool from the control is returned
        /// as is.
        /// </summary>
        public bool GetString(ref string str)
        {
            return m_pUtil.PVDFCtrl().Utility.GetString(ref str);
        }

        /// <summary>
        /// PtNew is always assigned a non-null point, even when the method returns false. A
        /// successful prompt yields an array whose first three entries become X, Y and Z. For
        /// example, {1.5, 2, 0} gives Pos_X 1.5, Pos_Y 2 and Pos_Z 0.
        /// </summary>
        public bool GetPoint(out CVDFPoint PtNew)
        {
            PtNew = new CVDFPoint();
            Double[] PostRet = m_pUtil.PVDFCtrl().Utility.GetPoint() as Double[];
            if (PostRet == null) return false;
            //point accepted 
            PtNew.Pos_X = PostRet[0];
            PtNew.Pos_Y = PostRet[1];
            PtNew.Pos_Z = PostRet[2];
            return true;
        }

        /// <summary>
        /// refPt is converted with PointToObject, as the other prompts do.
        /// </summary>
        public bool GetDist(CVDFPoint refPt, out double dist)
        {
            // dist is set to 0 first, so callers see 0 whenever the prompt returns null and the
            // method returns false.
            dist = 0;
            object cPoint = CVDFDataTool.PointToObject(refPt);
            object retObj = m_pUtil.PVDFCtrl().Utility.GetDist(cPoint);
            if (retObj == null) return false;
            dist = (double)retObj;
            return true;
        }

        /// <summary>
        /// PtCue is handed to the control as the line's reference point. As in GetPoint, a
        /// non-array result returns false and PtNew stays a default point.
        /// </summary>
        public bool GetLine(CVDFPoint PtCue, out CVDFPoint PtNew)
        {
            PtNew = new CVDFPoint();
            object cPt = CVDFDataTool.PointToObject(PtCue);
            object reg = m_pUtil.PVDFCtrl().Utility.GetLine(cPt);
            Double[] p = reg as Double[];
            if (p == null) return false;
            PtNew.Pos_X = p[0];
            PtNew.Pos_Y = p[1];
            PtNew.Pos_Z = p[2];
            return true;
        }

        /// <summary>
        /// Same pattern as GetLine, but it uses the control's corner prompt with PtCur as the fixed
        /// corner.
        /// </summary>
        public bool GetConner(CVDFPoint PtCur, out CVDFPoint PtNew)
        {
            PtNew = new CVDFPoint();
            object cPt = CVDFDataTool.PointToObject(PtCur);
            Double[] retPt = m_pUtil.PVDFCtrl().Utility.GetCorner(cPt) as Double[];
            if (retPt == null) return false;
            PtNew.Pos_X = retPt[0];
            PtNew.Pos_Y = retPt[1];
            PtNew.Pos_Z = retPt[2];
            return true;
        }

        /// <summary>
        /// The control returns radians. When bRad is false, the value is converted with the
        /// control's radians-to-degrees helper, so π/2 comes back as 90.
        /// </summary>
        public double geomAngle(CVDFPoint PtCur, CVDFPoint PtNew, bool bRad)
        {
            object cPt = CVDFDataTool.PointToObject(PtCur);
            object cPt2 = CVDFDataTool.PointToObject(PtNew);
            double rad = m_pUtil.PVDFCtrl().Utility.geomAngle(cPt, cPt2);
            if (bRad == false)
            {
                rad = m_pUtil.PVDFCtrl().Utility.geomRadToDegrees(rad);
            }
            return rad;
        }

        /// <summary>
        /// Returns 0 and leaves Pt null when nothing is picked. Otherwise the picked point is
        /// written into Pt, and the entity is mapped to its integer ID through CVDF_DraweAdapt.
        /// </summary>
        public int GetEntity(out CVDFPoint Pt)
        {
            Pt = null;
            object ptObj = null;
            var Ent = m_pUtil.PVDFCtrl().Utility.GetEntity(ref ptObj);
            if (Ent == null) return 0;
            CVDFDataTool.ObjectToPoint(ptObj, ref Pt);
            return CVDF_DraweAdapt.GetIDFromObject(Ent);
        }

        /// <summary>
        /// Looks up the entity under a given point rather than prompting, and returns 0 when the
        /// document finds none.
        /// </summary>
        public int GetEntityFromPT(CVDFPoint PtCur)
        {
            object cPt = CVDFDataTool.PointToObject(PtCur);
            VDrawI5.vdFigure pEnt = m_pUtil.PVDFCtrl().ActiveDocument.GetEntityFromPOINT(cPt);
            if (pEnt == null) return 0;
            return CVDF_DraweAdapt.GetIDFromObject(pEnt);
        }

        /// <summary>
        /// Returns -1 when the document reports no grip at the point. On success it returns the
        /// grip index and sets nFigID to the owning figure's ID, or leaves it 0 if no figure came
        /// back.
        /// </summary>
        public int GetGripFromPOINT(CVDFPoint PtCur, out int nFigID)
        {
            nFigID = 0;
            VDrawI5.vdFigure pFig = null;
            object ptObj = CVDFDataTool.PointToObject(PtCur);
            short id = -1;
            if (!m_pUtil.PVDFCtrl().ActiveDocument.GetGripFromPOINT(ptObj, out pFig, out id)) return -1;
            if (pFig != null)
            {
                nFigID = CVDF_DraweAdapt.GetIDFromObject(pFig);
            }
            return id;
        }

        /// <summary>
        /// Uses the control's current cursor position. If the document reports both a top figure
        /// and a nested sub-figure, the sub-figure's ID wins. The method returns 0 when neither is
        /// found.
        /// </summary>
        public int GetMouseOverEntity()
        {
            var obj = m_pUtil.PVDFCtrl().CursorPos;
            VDrawI5.vdFigure pFig = null;
            VDrawI5.vdFigure pFigSub = null;
            VDrawI5.vdmatrix ptInnerEnt = null;
            m_pUtil.PVDFCtrl().ActiveDocument.GetMouseOverEntity(obj, ref pFig, ref pFigSub, ref ptInnerEnt);
            if (pFigSub != null) return CVDF_DraweAdapt.GetIDFromObject(pFigSub);
            else if(pFig != null) return CVDF_DraweAdapt.GetIDFromObject(pFig);
            return 0;
        }

        /// <summary>
        /// Always returns a new point filled from the cursor position, so there is no failure
        /// value.
        /// </summary>
        public CVDFPoint GetMousePos()
        {
            var obj = m_pUtil.PVDFCtrl().CursorPos;
            CVDFPoint pt = new CVDFPoint();
            CVDFDataTool.ObjectToPoint(obj, ref pt);
            return pt;
        }

        /// <summary>
        /// Converts the point in place: Pt is read, sent through the control's world-to-CCS
        /// conversion, and overwritten with the result.
        /// </summary>
        public void WCS2CCS(ref CVDFPoint Pt)
        {
            object pObj = CVDFDataTool.PointToObject(Pt);
            m_pUtil.PVDFCtrl().Utility.WorldToCCS(ref pObj);
            CVDFDataTool.ObjectToPoint(pObj, ref Pt);
        }

        /// <summary>
        /// Inverse of WCS2CCS, done the same way in place on Pt.
        /// </summary>
        public void CCS2WCS(ref CVDFPoint Pt)
        {
            object pObj = CVDFDataTool.PointToObject(Pt);
            m_pUtil.PVDFCtrl().Utility.CCSToWorld(ref pObj);
            CVDFDataTool.ObjectToPoint(pObj, ref Pt);
        }

        public bool UCSWorld()
        {
            return m_pUtil.PVDFCtrl().CommandAction.UCSWorld();
        }

        /// <summary>
        /// Applies the UCS command to the active layout of the wrapper document, with strType
        /// passed straight through.
        /// </summary>
        public void UCS(string strType)
        {
            IvdDocument doc = m_pUtil.PVDFCtrl().ActiveDocument.WrapperObject;
            var vdraw = doc.ActiveLayOut;
            vdraw.UCS(strType);
        }

        /// <summary>
        /// nFrom and nTo are passed unchanged to the layout's TransPoint. The converted value is
        /// returned in a new CVDFPoint instead of being written back through pt.
        /// </summary>
        public CVDFPoint TranPtLayout(CVDFPoint pt, int nFrom, int nTo)
        {
            object pObj = CVDFDataTool.PointToObject(pt);
            m_pUtil.PVDFCtrl().ActiveDocument.ActiveLayOut.TransPoint(ref pObj, nFrom, nTo);
            CVDFPoint pt1 = new CVDFPoint();
            CVDFDataTool.ObjectToPoint(pObj, ref pt1);
            return pt1;
        }

        /// <summary>
        /// Fixed zoom call with type "E" and empty extra parameters. The overload below lets the
        /// caller choose the type.
        /// </summary>
        public void ZoomAll()
        { 
            m_pUtil.PVDFCtrl().CommandAction.Zoom("E", "", "");
        }

        public void ZoomAll(string strZoomType)
        { 
            m_pUtil.PVDFCtrl().CommandAction.Zoom(strZoomType, "", "");
        }

        /// <summary>
        /// CrossSize is set to 0 while the user drags the zoom window and then restored to the
        /// saved value. The restore runs only if the Zoom call returns normally.
        /// </summary>
        public void ZoomWindow()
        {
            short bakSize = m_pUtil.PVDFCtrl().CrossSize;
            m_pUtil.PVDFCtrl().CrossSize = 0;
            m_pUtil.PVDFCtrl().CommandAction.Zoom("W", "USER", "USER");
            m_pUtil.PVDFCtrl().CrossSize = bakSize;
        }

        public void ZoomScale(double dScale)
        {
            m_pUtil.PVDFCtrl().CommandAction.Zoom("S", dScale, "");
        }

        /// <summary>
        /// Zooms to the window spanned by two given points instead of prompting the user for them.
        /// </summary>
        public void ZoomWindow(CVDFPoint Pt1, CVDFPoint Pt2)
        {
            m_pUtil.PVDFCtrl().CommandAction.Zoom("W", CVDFDataTool.PointToObject(Pt1), CVDFDataTool.PointToObject(Pt2));
        }

        public void Zoom(string strType, double dScale, string para)
        {
            m_pUtil.PVDFCtrl().CommandAction.Zoom(strType, dScale, para);
        }

        public void Zoom(string strType, string para1, string para2)
        {
            m_pUtil.PVDFCtrl().CommandAction.Zoom(strType, para1, para2);
        }

        /// <summary>
        /// Returns the ID of ActiveDocument.Entities.Last, read right after a successful CmdDim, or
        /// 0 on failure. The dimension type is cast across to the control's enum, so the two enums
        /// must share numeric values.
        /// </summary>
        public int CmdDim(VdConstDimType dimType, List<CVDFPoint> arPt, CVDFPoint Pos, double dRotation)
        {
            bool bRet = m_pUtil.PVDFCtrl().CommandAction.CmdDim((VDrawI5.VdConstDimType)dimType, CVDFDataTool.PointsToObject(arPt), CVDFDataTool.PointToObject(Pos), dRotation);
            if (!bRet) return 0;
            int num = CVDF_DraweAdapt.GetIDFromObject(m_pUtil.PVDFCtrl().ActiveDocument.Entities.Last);
            return num;
        }

        /// <summary>
        /// Same as the overload above, but the dimension position is given as a string parameter
        /// instead of a point.
        /// </summary>
        public int CmdDim(VdConstDimType dimType, List<CVDFPoint> arPt, string Pos, double dRotation)
        {
            bool bRet = m_pUtil.PVDFCtrl().CommandAction.CmdDim((VDrawI5.VdConstDimType)dimType, CVDFDataTool.PointsToObject(arPt), Pos, dRotation);
            if (!bRet) return 0;
            int num = CVDF_DraweAdapt.GetIDFromObject(m_pUtil.PVDFCtrl().ActiveDocument.Entities.Last);
            return num;
        }

        public bool CmdSelect(string CmdPara)
        {
            return m_pUtil.PVDFCtrl().CommandAction.CmdSelect(CmdPara);
        }

        /// <summary>
        /// If no selection has this name, the name string itself is passed to CmdClipCut. Otherwise
        /// the found selection object is passed.
        /// </summary>
        public bool CmdClipCut(string strSelectName)
        {
            var pSel = m_pUtil.PVDFCtrl().ActiveDocument.Selections.FindName(strSelectName);
            if (pSel == null) return m_pUtil.PVDFCtrl().CommandAction.CmdClipCut(strSelectName);
            return m_pUtil.PVDFCtrl().CommandAction.CmdClipCut(pSel);
        }

        /// <summary>
        /// Returns the last entity's ID after a successful insert, or 0 if the control refuses the
        /// insert.
        /// </summary>
        public int CmdInsert(string strBlockName, string strPtPara, double dScaleX, double dScaleY, double dRotRad)
        {
            bool bType = m_pUtil.PVDFCtrl().CommandAction.CmdInsert(strBlockName, strPtPara, dScaleX, dScaleY, dRotRad);
            if (!bType) return 0;
            int num = CVDF_DraweAdapt.GetIDFromObject(m_pUtil.PVDFCtrl().ActiveDocument.Entities.Last);
            return num;
        }

        public int CmdInsert(string strBlockName, CVDFPoint Pos, double dScaleX, double dScaleY, double dRotRad)
        {
            bool bType = m_pUtil.PVDFCtrl().CommandAction.CmdInsert(strBlockName, CVDFDataTool.PointToObject(Pos), dScaleX, dScaleY, dRotRad);
            if (!bType) return 0;
            int num = CVDF_DraweAdapt.GetIDFromObject(m_pUtil.PVDFCtrl().ActiveDocument.Entities.Last);
            return num;
        }

        /// <summary>
        /// Each point is turned into a command parameter by CmdPtPara before the "3P" arc command
        /// runs, and the new arc's ID is read from Entities.Last.
        /// </summary>
        public int CmdArc3P(CVDFPoint Pos1, CVDFPoint Pos2, CVDFPoint Pos3)
        {
            bool bType = m_pUtil.PVDFCtrl().CommandAction.CmdArc("3P", CVDFDataTool.CmdPtPara(Pos1), CVDFDataTool.CmdPtPara(Pos2), CVDFDataTool.CmdPtPara(Pos3));
            if (!bType) return 0;
            int num = CVDF_DraweAdapt.GetIDFromObject(m_pUtil.PVDFCtrl().ActiveDocument.Entities.Last);
            return num;
        }

        public int CmdArc(CVDFPoint Pos1, double dRadius, double dStartAngle, double dEndAngle)
        {
            bool bType = m_pUtil.PVDFCtrl().CommandAction.CmdArc(CVDFDataTool.CmdPtPara(Pos1), dRadius, dStartAngle, dEndAngle);
            if (!bType) return 0;
            int num = CVDF_DraweAdapt.GetIDFromObject(m_pUtil.PVDFCtrl().ActiveDocument.Entities.Last);
            return num;
        }

        /// <summary>
        /// Passes "USER" in the end-angle slot instead of a number, then returns the last entity's
        /// ID as the other arc overloads do.
        /// </summary>
        public int CmdArc(CVDFPoint Pos1, double dRadius, double dStartAngle)
        {
            bool bType = m_pUtil.PVDFCtrl().CommandAction.CmdArc(CVDFDataTool.CmdPtPara(Pos1), dRadius, dStartAngle, "USER");
            if (!bType) return 0;
            int num = CVDF_DraweAdapt.GetIDFromObject(m_pUtil.PVDFCtrl().ActiveDocument.Entities.Last);
            return num;
        }

        public int CmdCircle(CVDFPoint Pos1, double dRadius)
        {
            bool bType = m_pUtil.PVDFCtrl().CommandAction.CmdCircle(CVDFDataTool.CmdPtPara(Pos1), dRadius);
            if (!bType) return 0;
            int num = CVDF_DraweAdapt.GetIDFromObject(m_pUtil.PVDFCtrl().ActiveDocument.Entities.Last);
            return num;
        }

        /// <summary>
        /// Passes "USER" in the radius slot instead of a number, then returns the last entity's ID
        /// on success.
        /// </summary>
        public int CmdCircle(CVDFPoint Pos1)
        {
            bool bType = m_pUtil.PVDFCtrl().CommandAction.CmdCircle(CVDFDataTool.CmdPtPara(Pos1), "USER");
            if (!bType) return 0;
            int num = CVDF_DraweAdapt.GetIDFromObject(m_pUtil.PVDFCtrl().ActiveDocument.Entities.Last);
            return num;
        }

        /// <summary>
        /// Returns false if the selection name is unknown. Trim IDs that do not resolve to a figure
        /// are skipped silently. The flag point is always appended last, so the argument array is
        /// the resolved figures followed by one point parameter. For example, IDs {5, 9} with only
        /// 5 found give [fig5, ptFlag].
        /// </summary>
        public bool CmdTrim(string strSelect, List<int> lstTrim, CVDFPoint ptFlag)
        {
            var pSel = m_pUtil.PVDFCtrl().ActiveDocument.Selections.FindName(strSelect);
            if (pSel == null) return false;
            List<Object> arParas = new List<object>();
            foreach (int t in lstTrim)
            {
                var pFig = CVDF_DraweAdapt.GetFromID(t, m_pUtil.PVDFCtrl().ActiveDocument);
                if (pFig != null) arParas.Add(pFig);
            }
            arParas.Add(CVDFDataTool.CmdPtPara(ptFlag));
            var res = m_pUtil.PVDFCtrl().CommandAction.CmdTrim(pSel, arParas.ToArray());
            return res;
        }

        /// <summary>
        /// Para is passed through unchanged with the found selection, and the method returns false
        /// when the selection name is unknown.
        /// </summary>
        public bool CmdExtend(string strSelect, string Para)
        {
            var pSel = m_pUtil.PVDFCtrl().ActiveDocument.Selections.FindName(strSelect);
            if (pSel == null) return false;
            var res = m_pUtil.PVDFCtrl().CommandAction.CmdExtend(pSel, Para);
            return res;
        }

        /// <summary>
        /// Builds two pairs, each made of a figure and its pick point, in that order. The method
        /// returns false as soon as either ID fails to resolve, and in that case CmdFillet is never
        /// called.
        /// </summary>
        public bool CmdFillet(int nFig1ID, CVDFPoint pt1, int nFig2ID, CVDFPoint pt2)
        {
            List<Object> arFillet1 = new List<object>();
            List<Object> arFillet2 = new List<object>();
            var fig1 = CVDF_DraweAdapt.GetFromID(nFig1ID, m_pUtil.PVDFCtrl().ActiveDocument);
            if (fig1 == null) return false;
            arFillet1.Add(fig1);
            arFillet1.Add(CVDFDataTool.PointToObject(pt1));
            fig1 = CVDF_DraweAdapt.GetFromID(nFig2ID, m_pUtil.PVDFCtrl().ActiveDocument);
            if (fig1 == null) return false;
            arFillet2.Add(fig1);
            arFillet2.Add(CVDFDataTool.PointToObject(pt2));
            var res = m_pUtil.PVDFCtrl().CommandAction.CmdFillet(arFillet1.ToArray(), arFillet2.ToArray());
            return res;
        }

        public bool CmdErase(string Para)
        {
            var res = m_pUtil.PVDFCtrl().CommandAction.CmdErase(Para);
            return res;
        }

        /// <summary>
        /// Copy, Move, Rotate and Mirror share one shape: look up the named selection, return false
        /// if it is missing, and convert each point with CmdPtPara before calling the command.
        /// </summary>
        public bool CmdCopy(string SelectName, CVDFPoint PtFrom, CVDFPoint PtTo)
        {
            var pSel = m_pUtil.PVDFCtrl().ActiveDocument.Selections.FindName(SelectName);
            if (pSel == null) return false;
            var res = m_pUtil.PVDFCtrl().CommandAction.CmdCopy(pSel,
                CVDFDataTool.CmdPtPara(PtFrom), CVDFDataTool.CmdPtPara(PtTo));
            return res;
        }

        public bool CmdMove(string SelectName, CVDFPoint PtFrom, CVDFPoint PtTo)
        {
            var pSel = m_pUtil.PVDFCtrl().ActiveDocument.Selections.FindName(SelectName);
            if (pSel == null) return false;
            var res = m_pUtil.PVDFCtrl().CommandAction.CmdMove(pSel, 
                CVDFDataTool.CmdPtPara(PtFrom), CVDFDataTool.CmdPtPara(PtTo));
            return res;
        }

        public bool CmdRotate(string SelectName, CVDFPoint PtFrom, string Para)
        {
            var pSel = m_pUtil.PVDFCtrl().ActiveDocument.Selections.FindName(SelectName);
            if (pSel == null) return false;
            var res = m_pUtil.PVDFCtrl().CommandAction.CmdRotate(pSel
                ,CVDFDataTool.CmdPtPara(PtFrom), Para);
            return res;
        }

        public bool CmdMirror(string SelectName, CVDFPoint BasePt, CVDFPoint secondPt, string Para)
        {
            var pSel = m_pUtil.PVDFCtrl().ActiveDocument.Selections.FindName(SelectName);
            if (pSel == null) return false;
            var res = m_pUtil.PVDFCtrl().CommandAction.CmdMirror(pSel
                , CVDFDataTool.CmdPtPara(BasePt), CVDFDataTool.CmdPtPara(secondPt), Para);
            return res;
        }

        /// <summary>
        /// The name "USER" skips the selection lookup and goes to CmdClipCopy as a string. Any
        /// other name must match an existing selection, or the method returns false.
        /// </summary>
        public bool CmdClipCopy(string SelectName)
        {
            if (SelectName == "USER")
            {
                return m_pUtil.PVDFCtrl().CommandAction.CmdClipCopy(SelectName);
            }
            var pSel = m_pUtil.PVDFCtrl().ActiveDocument.Selections.FindName(SelectName);
            if (pSel == null) return false;
            var res = m_pUtil.PVDFCtrl().CommandAction.CmdClipCopy(pSel);
            return res;
        }
        /// <summary>
        /// BasePt becomes the paste insertion parameter through CmdPtPara, and the command's bool
        /// is returned.
        /// </summary>
        public bool CmdClipPaste(CVDFPoint BasePt)
        {
            var res = m_pUtil.PVDFCtrl().CommandAction.CmdClipPaste(CVDFDataTool.CmdPtPara(BasePt));
            return res;
        }

        public void View3D(string viewAngle)
        {
            m_pUtil.PVDFCtrl().CommandAction.View3D(viewAngle);
        }

        /// <summary>
        /// Sends raw command text to the control and returns its acceptance flag.
        /// </summary>
        public bool PostCommandString(string strCmd)
        {
            return m_pUtil.PVDFCtrl().PostCommandString(strCmd);
        }

        /// <summary>
        /// Undo writing is enabled before "BEGIN", so the steps that follow are recorded as one
        /// group until EndUndo.
        /// </summary>
        public void StartUndo()
        {
            m_pUtil.PVDFCtrl().Actions.DisableUndoWrite = false;
            m_pUtil.PVDFCtrl().CommandAction.Undo("BEGIN");
        }

        /// <summary>
        /// Closes the group with "END". If that call reports failure, it runs Undo with an empty
        /// string instead. Either way, undo writing is left disabled.
        /// </summary>
        public void EndUndo()
        {
            if (!m_pUtil.PVDFCtrl().CommandAction.Undo("END"))
            {
                m_pUtil.PVDFCtrl().CommandAction.Undo("");
            }
            m_pUtil.PVDFCtrl().Actions.DisableUndoWrite = true;
        }

        public void ClearUnDoMem()
        {
            m_pUtil.PVDFCtrl().ActiveDocument.ClearUndoMem();
        }

        /// <summary>
        /// Undo writing is turned on only for the duration of the call and always left disabled
        /// afterwards, whatever its state was before. Redo follows the same rule.
        /// </summary>
        public void Undo()
        {
            m_pUtil.PVDFCtrl().Actions.DisableUndoWrite = false;
            m_pUtil.PVDFCtrl().CommandAction.Undo("");
            m_pUtil.PVDFCtrl().Actions.DisableUndoWrite = true;
        }

        public void Redo()
        {
            m_pUtil.PVDFCtrl().Actions.DisableUndoWrite = false;
            m_pUtil.PVDFCtrl().CommandAction.Redo();
            m_pUtil.PVDFCtrl().Actions.DisableUndoWrite = true;
        }

        /// <summary>
        /// Sets the flag directly, so calling this between StartUndo and EndUndo changes whether
        /// the steps in between are recorded.
        /// </summary>
        public void DisableUndo(bool bDisable)
        {
            m_pUtil.PVDFCtrl().Actions.DisableUndoWrite = bDisable;
        }
        public bool  IsDisableUndo()
        {
            return m_pUtil.PVDFCtrl().Actions.DisableUndoWrite;
        }

        public void SetEnableToolTip(bool bEnable)
        {
            m_pUtil.PVDFCtrl().EnableToolTips = bEnable;
        }
        public bool IsEnableToolTip()
        {
            return m_pUtil.PVDFCtrl().EnableToolTips;
        }

        public void SetProgressBar(bool bShow)
        {
            m_pUtil.PVDFCtrl().EnableProgressBar = bShow;
        }

        public bool IsEnableProgressBar()
        {
            return m_pUtil.PVDFCtrl().EnableProgressBar;
        }

        public void SetProgressBarPercent(double dPercent)
        {
            m_pUtil.PVDFCtrl().SetProgressBarPercent(dPercent);
        }

        /// <summary>
        /// Both ints are narrowed to short without a range check. In the default unchecked context,
        /// 40000 becomes -25536 before it reaches the dialog.
        /// </summary>
        public int GetColorDlg(int exButtonFlag, int nSrcColoeIndex, string ButtonCaption)
        {
            int ret = m_pUtil.PVDFCtrl().Utility.GetColorDlg((short)exButtonFlag, (short)nSrcColoeIndex, ButtonCaption);
            return ret;
        }

        /// <summary>
        /// Passes false as the control's second argument and returns the selected value as given.
        /// </summary>
        public int GetLineTypeDlg(int lValue)
        {
            int lRet = m_pUtil.PVDFCtrl().Utility.GetLineTypeDlg(lValue, false);
            return lRet;
        }

        /// <summary>
        /// The line weight is cast to the control's enum and back, relying on both enums having the
        /// same numeric values.
        /// </summary>
        public VdConstLineWeight GetLineWeightDlg(VdConstLineWeight lValue)
        {
            var val = m_pUtil.PVDFCtrl().Utility.GetLineWeightDlg((VDrawI5.VdConstLineWeight)lValue);
            return (VdConstLineWeight)val;
        }

        /// <summary>
        /// Returns false when both names are equal or either layout is missing. The first layout is
        /// looked up only for that check. Each resolvable ID has its figure added to the second
        /// layout's entities, and unknown IDs are skipped. The method returns true even if no
        /// figure was added.
        /// </summary>
        public Boolean CopyEntities(List<int> lstIDs, string strLayout1, string strLayout2)
        {
            if (strLayout1 == strLayout2) return false;
            var layOuts = m_pUtil.PVDFCtrl().ActiveDocument.LayOuts;
            var doc = m_pUtil.PVDFCtrl().ActiveDocument;
            VDrawI5.vdLayout vl1 = doc.LayOuts.FindName(strLayout1);
            VDrawI5.vdLayout vl2 = doc.LayOuts.FindName(strLayout2);
            if (vl1 == null || vl2 == null) return false;
            foreach (int i in lstIDs)
            {
                VDrawI5.vdFigure figure = CVDF_DraweAdapt.GetFromID(i, doc);
                if (figure != null)
                {
                    vl2.Entities.AddItem(figure);
                }
            }
            return true;
        }

        /// <summary>
        /// Results come back through the ref parameters, computed by the control's renderer.
        /// </summary>
        public void PixelToView(int x, int y, ref double xx, ref double yy)
        {
            m_pUtil.PVDFCtrl().Render.PixelToView(x, y, ref xx, ref yy);
        }

        public void ViewToPixel(double xx, double yy, ref int x, ref int y)
        {
            m_pUtil.PVDFCtrl().Render.ViewToPixel(xx, yy, ref x, ref y);
        }

        /// <summary>
        /// Returns the renderer's current pixel size as given.
        /// </summary>
        public double PixelSize()
        {
            return m_pUtil.PVDFCtrl().Render.PixelSize;
        }

        /// <summary>
        /// The value is stored on the active document as an Int32 without validation.
        /// </summary>
        public void SetOSnapMode(Int32 bSnap)
        {
            m_pUtil.PVDFCtrl().ActiveDocument.OsnapMode = bSnap;
        }

        public Int32 GetOSnapMode()
        {
            return m_pUtil.PVDFCtrl().ActiveDocument.OsnapMode;
        }

        /// <summary>
        /// Returns without change when the document has no wrapper object.
        /// </summary>
        public void SetOsnapModePreserve(Boolean bPreserve)
        {
            var obj = m_pUtil.PVDFCtrl().ActiveDocument;
            IvdDocument doc = obj.WrapperObject;
            if (doc == null) return;
            doc.OsnapModePreserve = bPreserve;
        }

        /// <summary>
        /// Returns false when the wrapper object is missing, so "off" and "unavailable" look the
        /// same to callers.
        /// </summary>
        public Boolean GetOsnapModePreserve()
        {
            var obj = m_pUtil.PVDFCtrl().ActiveDocument;
            IvdDocument doc = obj.WrapperObject;
            if (doc == null) return false;
            return doc.OsnapModePreserve;
        }

        public void SetSnapMode(Boolean bSnap)
        {
            m_pUtil.PVDFCtrl().ActiveDocument.SnapMode = bSnap;
        }

        public Boolean GetSnapMode()
        {
            return m_pUtil.PVDFCtrl().ActiveDocument.SnapMode;
        }

        public void SetGridMode(Boolean bGrid)
        {
            m_pUtil.PVDFCtrl().ActiveDocument.GridMode = bGrid;
        }

        public Boolean GetGridMode()
        {
            return m_pUtil.PVDFCtrl().ActiveDocument.GridMode;
        }

        public void SetEnableAutoGripOn(Boolean bOn)
        {
            m_pUtil.PVDFCtrl().EnableAutoGripOn = bOn;
        }

        public Boolean GetEnableAutoGripOn()
        {
            return m_pUtil.PVDFCtrl().EnableAutoGripOn;
        }

        public void SetOrthoMode(Boolean bVal)
        {
            m_pUtil.PVDFCtrl().ActiveDocument.OrthoMode = bVal;
        }
        public Boolean GetOrthoMode()
        {
            return m_pUtil.PVDFCtrl().ActiveDocument.OrthoMode;
        }
        public Boolean GetPolarTrack()
        {
            return m_pUtil.PVDFCtrl().ActiveDocument.PolarTrack;
        }
        public void SetPolarTrack(Boolean bPolarTrack)
        {
            m_pUtil.PVDFCtrl().ActiveDocument.PolarTrack = bPolarTrack;
        }

        public Double GetPolarTrackAngle()
        {
            return m_pUtil.PVDFCtrl().ActiveDocument.PolarTrackAngle;
        }

        public void SetPolarTrackAngle(Double dTrackAngle)
        {
            m_pUtil.PVDFCtrl().ActiveDocument.PolarTrackAngle = dTrackAngle;
        }

        /// <summary>
        /// X is written first and then Y, each as a separate document property.
        /// </summary>
        public void SetOrgPt(Double dx, Double dy)
        {
            m_pUtil.PVDFCtrl().ActiveDocument.OriginX = dx;
            m_pUtil.PVDFCtrl().ActiveDocument.OriginY = dy;
        }
        public void GetOrgPt(ref double dx, ref double dy)
        {
            dx = m_pUtil.PVDFCtrl().ActiveDocument.OriginX;
            dy = m_pUtil.PVDFCtrl().ActiveDocument.OriginY;
        }

        public void SetEnableAutoFocus(bool bEnable)
        {
            m_pUtil.PVDFCtrl().Actions.EnableAutoFocus = bEnable;
        }

        public bool GetEnableAutoFocus()
        {
            return m_pUtil.PVDFCtrl().Actions.EnableAutoFocus;
        }

        public void SetMirrorText(bool bMirror)
        {
            m_pUtil.PVDFCtrl().ActiveDocument.MirrorText = bMirror;
        }
        public bool GetMirrorText()
        {
            return m_pUtil.PVDFCtrl().ActiveDocument.MirrorText;
        }

        /// <summary>
        /// The base angle is stored as given; by its parameter name the caller supplies radians.
        /// </summary>
        public void SetAngBase(Double dBaseRad)
        {
            m_pUtil.PVDFCtrl().ActiveDocument.Angbase = dBaseRad;
        }
        public Double GetAngBase()
        {
            return m_pUtil.PVDFCtrl().ActiveDocument.Angbase;
        }

        /// <summary>
        /// false selects CLOCKWISE and true selects COUNTER_CLOCKWISE, so the bool reads as
        /// "counter-clockwise".
        /// </summary>
        public void SetAngdir(bool bCCW)
        {
            if (!bCCW) m_pUtil.PVDFCtrl().ActiveDocument.Angdir = VDrawI5.VdConstAngDir.CLOCKWISE;
            else m_pUtil.PVDFCtrl().ActiveDocument.Angdir = VDrawI5.VdConstAngDir.COUNTER_CLOCKWISE;
        }
        /// <summary>
        /// Any direction value other than COUNTER_CLOCKWISE reads as false.
        /// </summary>
        public bool AngdirIsCCW()
        {
            return m_pUtil.PVDFCtrl().ActiveDocument.Angdir == VDrawI5.VdConstAngDir.COUNTER_CLOCKWISE;
        }

        /// <summary>
        /// The unit enum is cast to the control's enum, and precision is passed through for the
        /// control to format with.
        /// </summary>
        public string LReal2StringUnits(double dVal, VdConstLunits unit, int precision)
        {
            var str = m_pUtil.PVDFCtrl().Utility.LReal2StringUnits(dVal, (VDrawI5.VdConstLunits)unit, precision);
            return str;
        }

        public double LStringUnits2Real(string sVal, VdConstLunits unit, int precision)
        {
            var str = m_pUtil.PVDFCtrl().Utility.LStringUnits2Real(sVal, (VDrawI5.VdConstLunits)unit, precision);
            return str;
        }

        /// <summary>
        /// dBase and nDirect are passed through unchanged. They can be taken from GetAngBase and
        /// AngdirIsCCW so the text matches the document's angle settings.
        /// </summary>
        public string AReal2StringUnits(double dVal, VdConstAunits unit, int precision, double dBase, int nDirect)
        {
            var str = m_pUtil.PVDFCtrl().Utility.AReal2StringUnits(dVal, (VDrawI5.VdConstAunits)unit, precision, dBase, nDirect);
            return str;
        }

        public double AStringUnits2Real(string sVal, VdConstAunits unit, int precision, double dBase, int nDirect)
        {
            var val = m_pUtil.PVDFCtrl().Utility.AStringUnits2Real(sVal, (VDrawI5.VdConstAunits)unit, precision, dBase, nDirect);
            return val;
        }

        /// <summary>
        /// The setter can install any instance, including null, because nothing here checks the
        /// value.
        /// </summary>
        public CVDrawMouseData MouseInfo { get => m_MouseInfo; set => m_MouseInfo = value; }
    }
}
