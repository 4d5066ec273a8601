/*
 * Exercises the drawing control's figure, style, selection, hatch and file managers inside a real,
 * shown form. Each test goes through WithControl. It runs on an STA thread via Sta.Run, docks a
 * VDFUICtrl in a Form, shows it and hands the test the control and its CVDFUtil. Managers are
 * reached through that utility (FigMgr, StyleMgr, Selector, HatchMgr). Figures are built with P,
 * drawn with DrawEntity to get an id, read back with ReadFigData and compared using Same's
 * tolerance.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using MiviTro.Professional.Constants;
using vDrawUICtrl;
using WindowTests;
using Xunit;

public class DrawingControlTests
{
    /// <summary>
    /// Builds a point in the XY plane with Z fixed at zero, so every figure in these tests is flat.
    /// </summary>
    static CVDFPoint P(double x, double y) { CVDFPoint p = new CVDFPoint(); p.Set(x, y, 0); return p; }
    /// <summary>
    /// Compares only X and Y, within 1e-9, so small rounding from a store-and-read round trip does
    /// not fail a check; Z is ignored.
    /// </summary>
    static bool Same(CVDFPoint a, CVDFPoint b) { return Math.Abs(a.Pos_X - b.Pos_X) < 1e-9 && Math.Abs(a.Pos_Y - b.Pos_Y) < 1e-9; }

    /// <summary>A host form holding the drawing control, as the example program has it.</summary>
    static void WithControl(Action<VDFUICtrl, CVDFUtil> test)
    {
        // Windows Forms controls need an STA thread, and Sta.Run also turns an exception thrown
        // inside into a test failure.
        Sta.Run(() =>
        {
            using (Form f = new Form())
            {
                VDFUICtrl c = new VDFUICtrl { Dock = DockStyle.Fill };
                f.Controls.Add(c);
                // The form is shown before the test runs so the control's window handle exists;
                // the Escape test sends a message to that handle.
                f.Show();
                test(c, c.FigUtil());
            }
        });
    }

    [Fact]
    public void EachFigureKindReadsBackByIdWithItsData()
    {
        WithControl((c, u) =>
        {
            VDF_FigLine line = new VDF_FigLine { m_PointI = P(1, 2), m_PointJ = P(10, 5) };
            line.m_Color.SetByRGBVal(255, 0, 0);
            line.m_mapXData["beam"] = "B1";
            VDF_FigPolyLine poly = new VDF_FigPolyLine { m_bClose = true };
            poly.m_arrPoint.AddRange(new[] { P(0, 0), P(4, 0), P(4, 3) });
            poly.m_arrBulge.AddRange(new[] { 0, 0.5, 0 });
            VDF_FigCircle circle = new VDF_FigCircle { m_ptCent = P(5, 5), m_dRadius = 2 };
            VDF_FigArc arc = new VDF_FigArc { m_ptCent = P(1, 1), m_dRadius = 3, m_startAngle = 0.5, m_SweepAngle = 1.0 };
            VDF_FigText text = new VDF_FigText { m_Point = P(2, 8), m_strText = "A-1", m_dHeight = 2.5, m_dRotAngle = 0.3, m_strStyle = "Standard" };
            VDF_FigDim dim = new VDF_FigDim { m_nType = VDF_DIMTYPE.DIM_ALIGNED, m_DefPoint1 = P(0, 0), m_DefPoint2 = P(3, 4), m_LinePosition = P(-1, 2) };
            VDF_FigMText mtext = new VDF_FigMText { m_Point = P(6, 1), m_strText = "B-2", m_dLineSpaceFactor = 1.5, m_strStyle = "NoSuchStyle" };   // an unknown style keeps the current one

            // Pairs each figure with a predicate over the fields read back for it, so one loop can
            // draw and check all seven kinds. The arc's sweep is compared with a tolerance while
            // its start angle is compared exactly. The multiline text is expected to carry a
            // line-type scale of 1.0 although it never sets one.
            var checks = new List<Tuple<VDF_FigBase, Func<VDF_FigBase, bool>>>
            {
                Tuple.Create<VDF_FigBase, Func<VDF_FigBase, bool>>(line, r => { var l = (VDF_FigLine)r; return Same(l.m_PointI, P(1, 2)) && Same(l.m_PointJ, P(10, 5)) && l.m_Color.IsByRGB() && l.m_Color.GetRVal() == 255 && l.m_mapXData["beam"] == "B1"; }),
                Tuple.Create<VDF_FigBase, Func<VDF_FigBase, bool>>(poly, r => { var p = (VDF_FigPolyLine)r; return p.m_arrPoint.Count == 3 && Same(p.m_arrPoint[2], P(4, 3)) && p.m_arrBulge[1] == 0.5 && p.m_bClose; }),
                Tuple.Create<VDF_FigBase, Func<VDF_FigBase, bool>>(circle, r => { var o = (VDF_FigCircle)r; return Same(o.m_ptCent, P(5, 5)) && o.m_dRadius == 2; }),
                Tuple.Create<VDF_FigBase, Func<VDF_FigBase, bool>>(arc, r => { var a = (VDF_FigArc)r; return a.m_dRadius == 3 && a.m_startAngle == 0.5 && Math.Abs(a.m_SweepAngle - 1.0) < 1e-12; }),
                Tuple.Create<VDF_FigBase, Func<VDF_FigBase, bool>>(text, r => { var t = (VDF_FigText)r; return t.m_strText == "A-1" && Same(t.m_Point, P(2, 8)) && t.m_dHeight == 2.5 && t.m_dRotAngle == 0.3 && t.m_strStyle == "Standard"; }),
                Tuple.Create<VDF_FigBase, Func<VDF_FigBase, bool>>(dim, r => { var d = (VDF_FigDim)r; return d.m_nType == VDF_DIMTYPE.DIM_ALIGNED && Same(d.m_DefPoint2, P(3, 4)); }),
                Tuple.Create<VDF_FigBase, Func<VDF_FigBase, bool>>(mtext, r => { var m = (VDF_FigMText)r; return m.m_strText == "B-2" && m.m_dLineSpaceFactor == 1.5 && m.m_LineTypeScale == 1.0; }),
            };
            foreach (var check in checks)
            {
                // DrawEntity returns the new figure's id; a positive id counts as success, and the
                // type name labels a failed assertion.
                int id = u.FigMgr().DrawEntity(check.Item1);
                Assert.True(id > 0, check.Item1.GetType().Name);
                // The stored type for the id must match the type the figure object reports, so
                // each class maps to its own entity kind.
                Assert.Equal(check.Item1.GetFigType(), u.FigMgr().GetFigType(id));
                // Both flags are false for every ordinary read here; the deleted-figure check
                // passes true, true and still expects null.
                VDF_FigBase read = u.FigMgr().ReadFigData(id, false, false);
                // The read-back copy must carry the assigned id in m_nID as well as the
                // kind-specific data.
                Assert.True(read != null && read.m_nID == id && check.Item2(read), check.Item1.GetType().Name);
            }
            // The aligned dimension runs from (0,0) to (3,4), so its length is sqrt(3*3 + 4*4) =
            // 5, checked to 9 decimals. dim.m_nID is read from the object that was passed in, so
            // the test relies on DrawEntity writing the id back into it.
            Assert.Equal(5.0, u.FigMgr().GetDimLength(dim.m_nID), 9);
            // Seven figures were drawn, so the entity list must hold exactly those seven and
            // nothing else.
            Assert.Equal(7, u.FigMgr().GetAllEntity().Count);
        });
    }

    [Fact]
    public void UpdateChangesAndDeleteRemovesAFigure()
    {
        WithControl((c, u) =>
        {
            // Draws a line, edits the copy that ReadFigData returns, and writes it back with
            // UpDataEntity under the same id.
            int id = u.FigMgr().DrawEntity(new VDF_FigLine { m_PointI = P(0, 0), m_PointJ = P(1, 1) });
            VDF_FigLine changed = (VDF_FigLine)u.FigMgr().ReadFigData(id, false, false);
            changed.m_PointJ = P(7, 3);
            changed.m_strToolTip = "moved";
            Assert.True(u.FigMgr().UpDataEntity(id, changed));
            VDF_FigLine read = (VDF_FigLine)u.FigMgr().ReadFigData(id, false, false);
            Assert.True(Same(read.m_PointJ, P(7, 3)) && read.m_strToolTip == "moved");
            Assert.False(u.FigMgr().UpDataEntity(id, new VDF_FigCircle()));   // a line is not updated as a circle

            // After deletion the id is gone everywhere: ReadFigData returns null even with both
            // flags true, GetAllEntity omits it, and CopyFigs yields nothing.
            Assert.True(u.FigMgr().DeleteFigure(id));
            Assert.Null(u.FigMgr().ReadFigData(id, true, true));
            Assert.DoesNotContain(id, u.FigMgr().GetAllEntity());
            List<int> copies;
            u.FigMgr().CopyFigs(new List<int> { id }, out copies);            // a deleted figure is not copied
            Assert.Empty(copies);
        });
    }

    [Fact]
    public void LayerIsAddedMadeCurrentLockedAndDeleted()
    {
        WithControl((c, u) =>
        {
            CVDFStyleMgr s = u.StyleMgr();
            // The layer colour is given as the int 0x0000FF; the same value comes back as the
            // by-layer colour of a figure drawn on the layer.
            Assert.True(s.AddLayer(new VDF_FigLayerStyle { m_strName = "Beams", m_Color = 0x0000FF }));
            Assert.True(s.SetCurrentLayer("Beams"));
            // A name that was never added is refused and the current layer stays "Beams".
            Assert.False(s.SetCurrentLayer("Missing"));
            int id = u.FigMgr().DrawEntity(new VDF_FigLine { m_PointI = P(0, 0), m_PointJ = P(1, 0) });
            Assert.Equal("Beams", u.FigMgr().GetFigLayerName(id));          // new figures go on the current layer
            Assert.Equal(0x0000FF, u.FigMgr().GetFigColorRGB(id));           // by-layer colour

            // The lock is checked in two ways: the flag in the layer record read back, and
            // IsLockLayer.
            s.SetLayerLock("Beams", true);
            VDF_FigLayerStyle layer;
            Assert.True(s.ReadLayer("Beams", out layer) && layer.m_bLock && s.IsLockLayer("Beams"));

            // The delete succeeds even though the layer is locked, is current and still holds a
            // figure.
            Assert.True(s.DeleteLayer("Beams"));
            Assert.False(s.ExistLayer("Beams"));
            // A second delete of the same name returns false, so DeleteLayer reports whether a
            // layer was actually removed.
            Assert.False(s.DeleteLayer("Beams"));
        });
    }

    [Fact]
    public void GroupMadeFromIdsHoldsTheFiguresWithItsDescriptionAndSelectability()
    {
        WithControl((c, u) =>
        {
            int line = u.FigMgr().DrawEntity(new VDF_FigLine { m_PointI = P(0, 0), m_PointJ = P(1, 0) });
            int circle = u.FigMgr().DrawEntity(new VDF_FigCircle { m_ptCent = P(5, 5), m_dRadius = 2 });
            // Groups the line and the circle under "G1" with the description "pair"; the group
            // read back holds both entities and has m_SelectEnable false.
            Assert.True(u.StyleMgr().MakeGroupByID("G1", new List<int> { line, circle }, false, false, "pair", false));
            VDF_FigGroup group;
            Assert.True(u.StyleMgr().ReadGroup("G1", out group, false, false));
            Assert.Equal(2, group.m_Entitys.GetEntitySize());
            Assert.Equal("pair", group.m_strDes);
            Assert.False(group.m_SelectEnable);
        });
    }

    [Fact]
    public void NamedSelectionHoldsTheFiguresAndIsFreed()
    {
        WithControl((c, u) =>
        {
            CVDFSelector sel = u.Selector();
            int inside = u.FigMgr().DrawEntity(new VDF_FigLine { m_PointI = P(1, 1), m_PointJ = P(2, 2) });
            int crossing = u.FigMgr().DrawEntity(new VDF_FigLine { m_PointI = P(3, 1), m_PointJ = P(9, 1) });
            u.FigMgr().DrawEntity(new VDF_FigCircle { m_ptCent = P(1, 1), m_dRadius = 0.5 });

            List<int> ids;
            // Selects by layer "0", where these figures land, and by entity type "VDLINE" into the
            // set "S1". The circle on the same layer is left out, and the two lines come back in
            // drawing order. With the last argument true the picked figures are highlighted, as
            // the next check shows.
            Assert.True(sel.MakeSelect(new List<string> { "0" }, new List<string> { "VDLINE" }, out ids, "S1", true));
            Assert.Equal(new[] { inside, crossing }, ids);
            Assert.True(sel.FigIsInSelect(crossing, "S1") && u.FigMgr().IsHighlight(crossing));
            Assert.True(sel.FreeSelect("S1", true));
            // GetSelectKeys returns how many ids the named set holds; once FreeSelect has run,
            // "S1" holds none and the highlight is gone.
            Assert.Equal(0, sel.GetSelectKeys(ref ids, "S1"));
            Assert.False(u.FigMgr().IsHighlight(crossing));

            // dragged left to right takes what lies inside; right to left also what crosses
            Assert.Equal(2, sel.MakeSelect("W", P(0, 0), P(4, 3), out ids, false));
            // Swapping the corners makes a crossing selection, which adds the crossing line: 3.
            Assert.Equal(3, sel.MakeSelect("C", P(4, 3), P(0, 0), out ids, false));
            // DelSelection removes the named set "C", so ExistSelect no longer finds it.
            Assert.True(sel.DelSelection("C", false) && !sel.ExistSelect("C"));
        });
    }

    [Fact]
    public void HatchPatternsAreAddedFoundUsedAndRemoved()
    {
        WithControl((c, u) =>
        {
            VDF_FigHatchMgr h = u.HatchMgr();
            VDF_FigHatchPatten brick = new VDF_FigHatchPatten { m_strName = "Brick" };
            // Gives the pattern exactly one hatch line, so the count found later shows which list
            // the manager kept.
            brick.m_HatchLine.Add(new VDF_FigHatchLine { m_dAngle = 0.5 });
            h.AddPatten(brick);
            brick.m_HatchLine.Clear();                                        // the manager keeps its own copy
            VDF_FigHatchPatten found;
            Assert.True(h.ExistPatten("Brick") && h.GetPatten("Brick", out found) && found.m_HatchLine.Count == 1);

            VDF_FigPolyLine poly = new VDF_FigPolyLine { m_bClose = true };
            poly.m_arrPoint.AddRange(new[] { P(0, 0), P(4, 0), P(4, 3) });
            // A closed polyline with single-hatch fill names the pattern, and the figure read back
            // must keep both the pattern name and the fill mode.
            poly.m_Hatch.m_FillMode = VdConstFill.VdFillModeSingleHatch;
            poly.m_Hatch.m_strHatchPatten = "Brick";
            VDF_FigPolyLine read = (VDF_FigPolyLine)u.FigMgr().ReadFigData(u.FigMgr().DrawEntity(poly), false, false);
            Assert.Equal("Brick", read.m_Hatch.m_strHatchPatten);
            Assert.Equal(VdConstFill.VdFillModeSingleHatch, read.m_Hatch.m_FillMode);

            // After RemovePatten both the existence check and the lookup fail.
            h.RemovePatten("Brick");
            Assert.False(h.ExistPatten("Brick") || h.GetPatten("Brick", out found));
        });
    }

    [Fact]
    public void EscapeClearsTheSelection()
    {
        WithControl((c, u) =>
        {
            int id = u.FigMgr().DrawEntity(new VDF_FigLine { m_PointI = P(0, 0), m_PointJ = P(1, 0) });
            // Puts the line into the SELECT_NAME_USER set with highlighting on; this is the set
            // that Escape is expected to empty.
            u.Selector().SelectFig(new List<int> { id }, CVDFSelector.SELECT_NAME_USER, true);
            Message esc = Message.Create(u.PVDFCtrl().Handle, 0x0100, (IntPtr)(int)Keys.Escape, IntPtr.Zero);   // WM_KEYDOWN
            // The key-down is delivered straight to the control's WindowTarget, so no real
            // keyboard input or focus is needed.
            u.PVDFCtrl().WindowTarget.OnMessage(ref esc);
            List<int> ids = null;
            Assert.Equal(0, u.Selector().GetSelectKeys(ref ids, CVDFSelector.SELECT_NAME_USER));
            Assert.False(u.FigMgr().IsHighlight(id));
        });
    }

    [Fact]
    public void SavedDrawingOpensAgain()
    {
        // A unique temp name keeps runs apart, and the finally block deletes the file even when an
        // assertion fails.
        string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".vdf");
        try
        {
            WithControl((c, u) =>
            {
                int id = u.FigMgr().DrawEntity(new VDF_FigCircle { m_ptCent = P(5, 5), m_dRadius = 2 });
                // Saves in the VDF file version, then RemoveAllEntity empties the drawing, so the
                // next null read proves the circle can only come back from the file.
                Assert.True(u.SaveAs(file, (int)VDrawI5.VdConstFileVer.VDF));
                u.FigMgr().RemoveAllEntity();
                Assert.Null(u.FigMgr().ReadFigData(id, false, false));
                string opened = "";
                // FileOpen reports the opened path through its ref argument, and the circle
                // reappears under its old id with radius 2.
                Assert.True(u.FileOpen(file, ref opened));
                Assert.Equal(file, opened);
                Assert.Equal(2.0, ((VDF_FigCircle)u.FigMgr().ReadFigData(id, false, false)).m_dRadius);
                // A file that does not exist makes FileOpen return false.
                Assert.False(u.FileOpen(file + ".missing", ref opened));
            });
        }
        finally { File.Delete(file); }
    }
}
