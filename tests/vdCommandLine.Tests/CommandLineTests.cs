/*
 * Drives the vdCommandLine control with simulated key presses. WithCommandLine shows the control
 * docked in a form on an STA thread and loads commands.txt from the base directory. It also checks
 * that a missing file is refused, then runs the test. Type feeds each character through
 * ProcessKeyDownMessage, and the tests watch the popup form and the two events raised on Enter.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using MiviTro.Professional.vdCommandLine;
using WindowTests;
using Xunit;

public class CommandLineTests
{
    /// <summary>A shown command line with the commands of tests/data/commands.txt loaded.</summary>
    static void WithCommandLine(Action<vdCommandLine> test)
    {
        Sta.Run(() =>
        {
            using (Form f = new Form())
            {
                vdCommandLine cl = new vdCommandLine { Dock = DockStyle.Bottom };
                f.Controls.Add(cl);
                f.Show();
                Assert.True(cl.LoadCommands(AppDomain.CurrentDomain.BaseDirectory, "commands.txt"));
                Assert.False(cl.LoadCommands(AppDomain.CurrentDomain.BaseDirectory, "missing.txt"));
                test(cl);
            }
        });
    }

    /// <summary>
    /// ProcessKeyDownMessage takes key codes, and a letter's key code equals its upper-case
    /// character code, so 'l' is sent as 76, which is Keys.L.
    /// </summary>
    static void Type(vdCommandLine cl, string keys) { foreach (char k in keys) cl.ProcessKeyDownMessage(char.ToUpperInvariant(k)); }

    [Fact]
    public void TypingPartOfANameFiltersThePopup()
    {
        WithCommandLine(cl =>
        {
            Type(cl, "li");
            // The popup is found among the open forms by its Name "PopUp", and only while it is
            // visible.
            Func<Form> popup = () => Application.OpenForms.Cast<Form>().FirstOrDefault(f => f.Name == "PopUp" && f.Visible);
            // The popup may only appear once pending window messages are pumped, so Until pumps
            // them for up to two seconds.
            Assert.True(Sta.Until(() => popup() != null));
            ListBox list = popup().Controls.OfType<ListBox>().Single();
            // "li" also matches inside a name, so "polyline" is listed along with "line".
            Assert.Equal(new[] { "line", "polyline" }, list.Items.Cast<string>());
        });
    }

    [Theory]
    [InlineData("l", "line", null)]      // a shortcut runs its command under the command's name
    [InlineData("zz", null, "zz")]       // text that names no command goes to the host as user text
    public void EnterRunsTheCommandOrHandsOnTheText(string typed, string command, string userText)
    {
        WithCommandLine(cl =>
        {
            string executed = null, entered = null;
            cl.CommandExecute += delegate (string name, bool isDefault, ref bool success) { executed = name; success = true; };
            cl.UserTextEnterPressed += (s, e) => entered = e.UsertText;
            Type(cl, typed);
            // Enter follows the typed text, and exactly one of CommandExecute and
            // UserTextEnterPressed fires, leaving the other captured value null.
            cl.ProcessKeyDownMessage((int)Keys.Enter);
            Assert.Equal(command, executed);
            Assert.Equal(userText, entered);
        });
    }
}
