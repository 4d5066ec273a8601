/*
 * Drives MainConvertDlg in both directions, the way a user would, and checks both its grids and
 * the model it writes on OK. Run opens the dialog with the file paths and a zero window handle and
 * captures its result in FormClosed. It waits until the dialog closes by itself or enables OK, and
 * only then hands it to the test's action. Grid, View, Edit and Click reach the DataGridView
 * inside each panel's GridControl and address cells with 1-based rows and columns. AppPathService
 * points at a fresh temp folder that Dispose removes, so map files saved on OK stay inside the
 * test.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Norbevia.Convert.SAP2000;
using Norbevia.DataBase.Jalnodex;
using Norbevia.Hub.Service;
using norbevia.convert.jalnodex;
using norbevia.convert;
using norbevia.util;
using Syncfusion.Windows.Forms.Grid;
using WindowTests;
using Xunit;

/// <summary>Drives the converter dialog as Program starts it; its maps go to a folder of each test's own.</summary>
public class ConverterDialogTests : IDisposable
{
    readonly string dir = Path.Combine(Path.GetTempPath(), "hub-" + Guid.NewGuid().ToString("N"));

    public ConverterDialogTests()
    {
        Directory.CreateDirectory(dir);
        // The folder is given with a trailing separator.
        AppPathService.INST.AppPath = dir + Path.DirectorySeparatorChar;
    }

    public void Dispose() { Directory.Delete(dir, true); }

    string Tmp(string name) { return Path.Combine(dir, name); }
    static string Data(string name) { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name); }

    /// <summary>Opens the dialog, lets it read its model, lets the "user" act, and returns how it closed.</summary>
    static DialogResult Run(bool toJalnodex, string s2k, string jalnodex, Action<MainConvertDlg> user)
    {
        // None stands for "not closed yet"; any other value means FormClosed has run.
        DialogResult result = DialogResult.None;
        // All dialog work runs inside Sta.Run, with 90000 as its limit.
        Sta.Run(() =>
        {
            MainConvertDlg dlg = new MainConvertDlg("s2k", toJalnodex) { AppFilePth = s2k, m_Hwnd = IntPtr.Zero, JalnodexFilePath = jalnodex };
            dlg.FormClosed += (s, e) => result = dlg.DialogResult;
            dlg.Show();
            // The dialog is ready once it has read the model and enabled OK. A failed read closes
            // it instead, and then the user action is skipped.
            Sta.Until(() => result != DialogResult.None || Find<Button>(dlg, "buttonOK").Enabled);
            if (result == DialogResult.None)
                user(dlg);
            // Closing a form shown with Show also disposes it, so a form the action already closed
            // is not closed twice.
            if (!dlg.IsDisposed) dlg.Close();
        }, 90000);
        return result;
    }

    /// <summary>
    /// Searches all nested controls and takes the first match; if no control has the name, the
    /// indexer throws.
    /// </summary>
    static T Find<T>(Control owner, string name) where T : Control { return (T)owner.Controls.Find(name, true)[0]; }
    /// <summary>
    /// The grid is the first child of the first child of the named panel.
    /// </summary>
    static GridControl Grid(MainConvertDlg dlg, string panel) { return (GridControl)Find<Panel>(dlg, panel).Controls[0].Controls[0]; }
    static DataGridView View(GridControl grid) { return (DataGridView)grid.Controls[0]; }

    /// <summary>Types (or picks) a cell's text in its editor, as the user does.</summary>
    static void Edit(GridControl grid, int row, int col, string text)
    {
        DataGridView view = View(grid);
        // The DataGridView indexer takes column then row, both 0-based, so grid cell (row 1,
        // column 2) is view[1, 0].
        view.CurrentCell = view[col - 1, row - 1];
        // BeginEdit fails on a read-only cell, which is why the story test writes its height
        // directly.
        Assert.True(view.BeginEdit(false));
        view.EditingControl.Text = text;
        view.EndEdit();
        // Lets the dialog's handlers for the changed value run before the next assertion.
        Application.DoEvents();
    }

    static void Click(GridControl grid, int row, int col)
    {
        // OnCellClick is protected, so reflection raises CellClick as a mouse click would.
        typeof(DataGridView).GetMethod("OnCellClick", BindingFlags.Instance | BindingFlags.NonPublic)
            .Invoke(View(grid), new object[] { new DataGridViewCellEventArgs(col - 1, row - 1) });
    }

    /// <summary>The section sizes the dialog shows, as "label=mm".</summary>
    static string[] Sizes(MainConvertDlg dlg)
    {
        GridControl sizes = Grid(dlg, "panelSectSize");
        // Column 1 holds the label and column 2 the value, for rows 1 to RowCount.
        return Enumerable.Range(1, sizes.RowCount).Select(r => sizes[r, 1].Text + "=" + sizes[r, 2].Text).ToArray();
    }

    static void PressOK(MainConvertDlg dlg) { Find<Button>(dlg, "buttonOK").PerformClick(); }

    [Fact]
    public void SapModelIsShownAndOkWritesTheJalnodexModel()
    {
        string output = Tmp("out.jalnodex");
        DialogResult result = Run(true, Data("model.s2k"), output, dlg =>
        {
            Assert.Equal("s2k转Mgt", dlg.Text);
            GridControl matl = Grid(dlg, "panelMaterial"), sect = Grid(dlg, "panelSection"), story = Grid(dlg, "panelStory");
            Assert.Equal(new[] { "S1", "C30" }, new[] { matl[1, 1].Text, matl[2, 1].Text });
            Assert.Equal(new[] { "S1", "C30" }, new[] { matl[1, 2].Text, matl[2, 2].Text });
            Assert.Equal(new[] { "R1", "GB-YB05", "SB", "R1" }, Enumerable.Range(2, 4).Select(c => sect[1, c].Text));
            Assert.Equal(new[] { "level2", "3", "3" }, Enumerable.Range(1, 3).Select(c => story[1, c].Text));
            PressOK(dlg);
        });
        Assert.Equal(DialogResult.OK, result);
        JalnodexConvertService model = new JalnodexConvertService();
        Assert.True(model.ImportModel(output));
        Assert.Equal(6, model.GetNodePool().Count);
        Assert.Equal(4, model.GetElementPool().Count);   // two frames, the quad area as two triangles
        Assert.Equal(new[] { "BX1", "R1" }, model.GetAllSections().Select(s => s.strFullName).OrderBy(n => n));
        Assert.Equal(2, model.GetStoryPool().Count);
        // Gravity loads point down (-Z), the Dir=Z area load up; the DEAD and LIVE point loads stay
        // two (read back in KN, mm).
        Assert.Equal(new[] { "DEAD CONLOAD GX 3", "DEAD UNILOAD GZ -0.005", "LIVE CONLOAD GZ -4" }, model.GetBeamLoadMap()
            .SelectMany(c => c.Value.Select(l => FormattableString.Invariant($"{c.Key} {l.nType} {l.strDir} {l.dVal1}"))).OrderBy(t => t));
        // Distinct collapses repeated lines. For example, 1.5 kN/m² is 1.5 / 1e6 = 1.5E-06 kN/mm².
        Assert.Equal(new[] { "DEAD GZ 1.5E-06", "LIVE GZ -2E-06" }, model.GetPressureMap()
            .SelectMany(c => c.Value.Select(p => FormattableString.Invariant($"{c.Key} {p.strDir} {p.dPU}"))).Distinct().OrderBy(t => t));
    }

    [Fact]
    public void JalnodexModelIsShownAndOkWritesTheSapModel()
    {
        string input = Tmp("Test1.jalnodex"), output = Tmp("out.s2k");
        // The input is copied into the test folder so the shared data file is never touched.
        File.Copy(Data("Test1.jalnodex"), input);
        DialogResult result = Run(false, output, input, dlg =>
        {
            Assert.Equal("Mgt转s2k", dlg.Text);
            GridControl matl = Grid(dlg, "panelMaterial"), sect = Grid(dlg, "panelSection"), story = Grid(dlg, "panelStory");
            Assert.Equal(new[] { "C30", "NORBEVIA-C30" }, new[] { matl[1, 1].Text, matl[1, 2].Text });
            Assert.Equal(new[] { "1F", "3", "0" }, Enumerable.Range(1, 3).Select(c => story[1, c].Text));
            // One beam-column row per section, its own name offered and filled in as the target.
            Assert.Equal(2, sect.RowCount);
            Assert.Equal(new[] { "梁柱", "梁柱" }, Enumerable.Range(1, 2).Select(r => sect[r, 1].Text));
            foreach (int c in new[] { 2, 3 })
                Assert.Equal(new[] { "COL1", "H300" }, Enumerable.Range(1, 2).Select(r => sect[r, c].Text));
            // Clicking the H300 row shows its sizes.
            Click(sect, 2, 2);
            Assert.Equal(new[] { "H=300.00", "B1=150.00", "tw=6.50" }, Sizes(dlg).Take(3));
            PressOK(dlg);
        });
        Assert.Equal(DialogResult.OK, result);
        SAP2000ConvertService sap = new SAP2000ConvertService();
        string err = "";
        Assert.True(sap.ImportModel(output, ref err), err);
        Assert.Equal(5, sap.GetNodeMgr().Count);
        Assert.Equal(3, sap.GetElementMgr().Count);
        Assert.Equal(0.5, sap.GetSectionMgr().GetByName("COL1", true).m_Sect1.dSize[0], 6);   // read back in m
        // The beam load down and the pressure up keep their sense.
        BeamLoad beam = (BeamLoad)sap.GetLineLoadMgr().Get(1);
        Assert.Equal(new object[] { "GZ", -8.0, -8.0 }, new object[] { beam.strDir, beam.dVal1, beam.dVal2 });
        FloorLoad area = (FloorLoad)sap.GetAreaLoadMgr().Get(1);
        Assert.Equal(new object[] { "GZ", 1.5 }, new object[] { area.strDir, area.dAngle });
        // The slab's floor load type has a DL and an LL case: each comes back as its own load.
        Assert.Equal(new[] { "DL -2", "LL -3" }, Enumerable.Range(1, sap.GetAreaLoadMgr().Count).Select(i => (FloorLoad)sap.GetAreaLoadMgr().Get(i))
            .Where(l => l.iDist == 2).Select(l => FormattableString.Invariant($"{l.strGroup} {l.dAngle}")).OrderBy(t => t));
    }

    [Theory]
    [InlineData("panelMaterial", 1, 2, "", new[] { 1 })]        // a blank target
    [InlineData("panelSection", 2, 5, "R1", new[] { 1, 2 })]    // two sections onto one target
    [InlineData("panelStory", 1, 3, "2", new[] { 1 })]          // a height that misses the storey below
    public void AWrongMappingTurnsItsRowsRedAndNothingIsWritten(string panel, int row, int col, string text, int[] red)
    {
        string output = Tmp("out.jalnodex");
        GridControl grid = null;
        DialogResult result = Run(true, Data("model.s2k"), output, dlg =>
        {
            grid = Grid(dlg, panel);
            if (panel == "panelStory") grid[row, col].Text = text;   // shown read-only: the data is wrong
            else Edit(grid, row, col, text);
            PressOK(dlg);
        });
        Assert.Equal(DialogResult.OK, result);   // the dialog closes with OK either way
        // No model file may be written when a mapping is wrong.
        Assert.False(File.Exists(output));
        // Red rows are found by their RowStyles back colour. Two sections mapped onto R1 mark both
        // rows.
        Assert.Equal(red, Enumerable.Range(1, grid.RowCount).Where(r => grid.RowStyles[r].BackColor == System.Drawing.Color.Red));
    }

    [Theory]
    [InlineData(true)]
    [InlineData(false)]
    public void AMissingModelFileClosesTheDialogWithReadFailed(bool toJalnodex)
    {
        // With no model to read, the dialog closes with Abort before OK is enabled, so the empty
        // action never runs.
        Assert.Equal(DialogResult.Abort, Run(toJalnodex, Tmp("none.s2k"), Tmp("none.jalnodex"), dlg => { }));
    }

    [Fact]
    public void PickingOrClickingASectionShowsItsSizesAndSketch()
    {
        Run(true, Data("model.s2k"), Tmp("out.jalnodex"), dlg =>
        {
            GridControl sect = Grid(dlg, "panelSection");
            // R1 is 0.5 by 0.3 m in Expected and is shown in mm as 500 and 300.
            Click(sect, 1, 2);
            Assert.Equal(new[] { "H=500.00", "B=300.00" }, Sizes(dlg));
            Assert.NotNull(Find<PictureBox>(dlg, "pictureBoxSectShape").Image);
            // Picking BX1 as the target shows its six sizes. 0.3, 0.2, 0.008 and 0.012 m become
            // 300, 200, 8 and 12.
            Edit(sect, 1, 5, "BX1");
            Assert.Equal(new[] { "H=300.00", "B=200.00", "tw=8.00", "tf=12.00", "C=0.00", "tf2=0.00" }, Sizes(dlg));
        });
    }

    [Fact]
    public void AUserSectionJoinsTheCatalogueAndItsShapesList()
    {
        string output = Tmp("out.jalnodex");
        Run(true, Data("model.s2k"), output, dlg =>
        {
            Find<Button>(dlg, "buttonUserDefSect").PerformClick();
            // Single fails the test unless exactly one UserDefSection form is open.
            UserDefSection form = Application.OpenForms.OfType<UserDefSection>().Single();
            Assert.Equal("H", Find<ComboBox>(form, "comboBoxSectShape").Text);
            Find<TextBox>(form, "textBoxSectName").Text = "UH1";
            GridControl sizes = Find<GridControl>(form, "SizeGrid");
            string[] mm = { "400", "200", "8", "12", "200", "12", "0", "0" };
            // The eight sizes are typed in mm into column 2, rows 1 to 8.
            for (int r = 1; r <= mm.Length; r++)
                Edit(sizes, r, 2, mm[r - 1]);
            Find<Button>(form, "buttonApply").PerformClick();
            // After Apply, the section catalogue knows UH1.
            Assert.True(MapSectionService.INST.ExitDataDB("UH1"));

            GridControl sect = Grid(dlg, "panelSection");
            Edit(sect, 1, 4, "H");            // R1 becomes an H section: the H list now holds UH1
            Edit(sect, 1, 5, "UH1");
            Assert.Equal("H=400.00", Sizes(dlg)[0]);
            PressOK(dlg);
        });
        JalnodexConvertService model = new JalnodexConvertService();
        Assert.True(model.ImportModel(output));
        Section uh1 = model.GetAllSections().Single(s => s.strFullName == "UH1");
        // Rounding to six places absorbs small conversion error.
        Assert.Equal(new[] { 400.0, 200.0, 8.0 }, uh1.m_Sect1.dSize.Take(3).Select(d => Math.Round(d, 6)));   // read back in mm
    }

    [Fact]
    public void TheMapsChosenAreSavedOnOkAndOfferedOnTheNextRun()
    {
        Run(true, Data("model.s2k"), Tmp("out.jalnodex"), dlg =>
        {
            GridControl matl = Grid(dlg, "panelMaterial");
            // The two targets are swapped, so the saved map differs from the names' own map.
            Edit(matl, 1, 2, "C30");
            Edit(matl, 2, 2, "S1");
            PressOK(dlg);
        });
        // OK saves the material map to a file under the test's folder.
        Assert.True(File.Exists(AppPathService.INST.DefaultS2kMaterialMapFile));
        MapMaterialService.INST.MapFileName = Tmp("other.map");   // forget the maps held in memory
        MapMaterialService.INST.LoadNameMap();
        Run(true, Data("model.s2k"), Tmp("out2.jalnodex"), dlg =>
        {
            GridControl matl = Grid(dlg, "panelMaterial");
            // The second run must offer the swapped targets read back from that file.
            Assert.Equal(new[] { "C30", "S1" }, new[] { matl[1, 2].Text, matl[2, 2].Text });
        });
    }
}
