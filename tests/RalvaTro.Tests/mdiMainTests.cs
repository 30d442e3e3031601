using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DravoNo;
using Xunit;

namespace RalvaTro.Tests
{
    public class mdiMainTests
    {
        // Items that start no job of their own (templates), and the two handlers that skip the call
        // when there is no controller.
        private static readonly string[] NoHandler = { "mnuHelpManual0", "mnuPopupLeadingIndicatorAddClock0",
            "mnuPopupLeadingIndicatorNewClock", "mnuPopupChartBookNewPage" };

        private static IEnumerable<ToolStripMenuItem> Items(ToolStripItemCollection items)
        {
            foreach (var item in items.OfType<ToolStripMenuItem>())
            {
                if (item.DropDownItems.Count == 0 || item.Name == "mnuTools") yield return item;
                foreach (var child in Items(item.DropDownItems)) yield return child;
            }
        }

        /// <summary>
        /// The main window opens with its menus, and every menu and popup item reaches its handler:
        /// with no controller, the handler's call fails and its log-and-swallow path logs the
        /// handler by name.
        /// </summary>
        [Fact]
        public void MainWindowOpensWithEveryMenuItemWiredToItsHandler()
        {
            string sDir = Path.Combine(Path.GetTempPath(), "RalvaTro.Tests." + Guid.NewGuid().ToString("N"));
            modOTError.InitError(sDir, "Test.log");
            modMain.goConverted = null;
            using (var form = new mdiMain())
            {
                form.Show();
                Assert.True(form.IsMdiContainer);
                Assert.Equal(new[] { "View", "Tools", "Help", "Test" }, form.MainMenuStrip.Items.Cast<ToolStripItem>().Select(i => i.Text));

                var popups = typeof(frmDirectX).GetFields(BindingFlags.Instance | BindingFlags.NonPublic)
                    .Where(f => f.FieldType == typeof(ContextMenuStrip)).Select(f => (ContextMenuStrip)f.GetValue(form)).ToList();
                Assert.Equal(10, popups.Count);
                var items = Items(form.MainMenuStrip.Items).Concat(popups.SelectMany(p => Items(p.Items)))
                    .Where(i => !NoHandler.Contains(i.Name)).ToList();
                Assert.Equal(159, items.Count);
                foreach (var item in items)
                {
                    item.PerformClick();
                    Assert.Contains("." + item.Name + "_Click", File.ReadAllText(modOTError.LogFile));
                }
                foreach (var popup in popups.Where(p => p.Name == "mnuPopupPlayback" || p.Name == "mnuPopupTransformMultiplier"))
                {
                    popup.Show(form, 10, 10);
                    popup.Close();
                    Assert.Contains("." + popup.Name + "_Opening", File.ReadAllText(modOTError.LogFile));
                }
            }
        }
    }
}
