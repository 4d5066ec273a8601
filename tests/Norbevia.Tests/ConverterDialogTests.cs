using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Norbevia.Convert.SAP2000;
using Norbevia.DataBase.Jalnodex;
using Norbevia.Hub.Service;
using norbevia.convert.jalnodex;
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
        AppPathService.INST.AppPath = dir + Path.DirectorySeparatorChar;
    }

    public void Dispose() { Directory.Delete(dir, true); }

    string Tmp(string name) { return Path.Combine(dir, name); }
    static string Data(string name) { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name); }

    /// <summary>Opens the dialog, lets it read its model, lets the "user" act, and returns how it closed.</summary>
    static DialogResult Run(bool toJalnodex, string s2k, string jalnodex, Action<MainConvertDlg> user)
    {
        DialogResult result = DialogResult.None;
        Sta.Run(() =>
        {
            MainConvertDlg dlg = new MainConvertDlg("s2k", toJalnodex) { AppFilePth = s2k, m_Hwnd = IntPtr.Zero, JalnodexFilePath = jalnodex };
            dlg.FormClosed += (s, e) => result = dlg.DialogResult;
            dlg.Show();
            Sta.Until(() => Find<Button>(dlg, "buttonOK").Enabled || result != DialogResult.None);
            if (result == DialogResult.None)
                user(dlg);
            if (!dlg.IsDisposed) dlg.Close();
        }, 90000);
        return result;
    }

    static T Find<T>(Control owner, string name) where T : Control { return (T)owner.Controls.Find(name, true)[0]; }
    static GridControl Grid(MainConvertDlg dlg, string panel) { return (GridControl)Find<Panel>(dlg, panel).Controls[0].Controls[0]; }
    static DataGridView View(GridControl grid) { return (DataGridView)grid.Controls[0]; }

    /// <summary>Types (or picks) a cell's text in its editor, as the user does.</summary>
    static void Edit(GridControl grid, int row, int col, string text)
    {
        DataGridView view = View(grid);
        view.CurrentCell = view[col - 1, row - 1];
        Assert.True(view.BeginEdit(false));
        view.EditingControl.Text = text;
        view.EndEdit();
        Application.DoEvents();
    }

    static void Click(GridControl grid, int row, int col)
    {
        typeof(DataGridView).GetMethod("OnCellClick", BindingFlags.Instance | BindingFlags.NonPublic)
            .Invoke(View(grid), new object[] { new DataGridViewCellEventArgs(col - 1, row - 1) });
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
    }

    [Fact]
    public void JalnodexModelIsShownAndOkWritesTheSapModel()
    {
        string input = Tmp("Test1.jalnodex"), output = Tmp("out.s2k");
        File.Copy(Data("Test1.jalnodex"), input);
        DialogResult result = Run(false, output, input, dlg =>
        {
            Assert.Equal("Mgt转s2k", dlg.Text);
            GridControl matl = Grid(dlg, "panelMaterial"), sect = Grid(dlg, "panelSection"), story = Grid(dlg, "panelStory");
            Assert.Equal(new[] { "C30", "NORBEVIA-C30" }, new[] { matl[1, 1].Text, matl[1, 2].Text });
            Assert.Equal(new[] { "1F", "3", "0" }, Enumerable.Range(1, 3).Select(c => story[1, c].Text));
            // Each section shows as a beam-column row and as a wall row, both without a target: type them.
            Assert.Equal(new[] { "梁柱", "梁柱", "墙", "墙" }, Enumerable.Range(1, 4).Select(r => sect[r, 1].Text));
            for (int r = 1; r <= 4; r++)
                Edit(sect, r, 3, "SAP-" + sect[r, 2].Text + r);
            PressOK(dlg);
        });
        Assert.Equal(DialogResult.OK, result);
        SAP2000ConvertService sap = new SAP2000ConvertService();
        string err = "";
        Assert.True(sap.ImportModel(output, ref err), err);
        Assert.Equal(5, sap.GetNodeMgr().Count);
        Assert.Equal(3, sap.GetElementMgr().Count);
        Assert.Equal(0.5, sap.GetSectionMgr().GetByName("COL1", true).m_Sect1.dSize[0], 6);   // read back in m
    }
}
