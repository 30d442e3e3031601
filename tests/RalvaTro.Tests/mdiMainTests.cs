/*
 * Drives the main window's menu to raise a test error, then checks that the error is written to
 * the log file and that an error window opens showing its text. It then checks that
 * CloseAllErrorForms removes that window.
 */
using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DravoNo;
using Xunit;

namespace RalvaTro.Tests
{
    public class mdiMainTests
    {
        /// <summary>
        /// Searches depth-first by Name through the menu items and their drop-downs, skipping
        /// entries that are not ToolStripMenuItem, and returns the first match or null.
        /// </summary>
        private static ToolStripMenuItem Item(ToolStripItemCollection items, string sName)
        {
            foreach (var item in items.OfType<ToolStripMenuItem>())
            {
                if (item.Name == sName) return item;
                var child = Item(item.DropDownItems, sName);
                if (child != null) return child;
            }
            return null;
        }

        /// <summary>
        /// Test > Error Handling > Unsolved: the error that the controller raises is logged by the
        /// main window and shown in an error window, which CloseAllErrorForms closes.
        /// </summary>
        [Fact]
        public void UnsolvedErrorIsLoggedAndShownInAnErrorWindow()
        {
            // A new GUID-named folder gives each run its own place for the log that InitError sets
            // up.
            string sDir = Path.Combine(Path.GetTempPath(), "RalvaTro.Tests." + Guid.NewGuid().ToString("N"));
            modOTError.InitError(sDir, "Test.log");
            modMain.goConverted = new CMainController();
            using (var form = new mdiMain())
            {
                form.Show();
                Item(form.MainMenuStrip.Items, "mnuTestErrorHandlingUnsolved").PerformClick();
                // The log line reads "ERROR -2" while the window's text box reads "Error -2".
                Assert.Contains("ERROR -2: Testing error handling", File.ReadAllText(modOTError.LogFile));
                Form frmError = Application.OpenForms.Cast<Form>().Single(f => f.Text == modGlobalConstants.PRODUCT_NAME + " Error");
                Assert.Equal("Error -2: Testing error handling", frmError.Controls.OfType<TextBox>().Single().Text);
                modOTError.CloseAllErrorForms();
                Assert.DoesNotContain(Application.OpenForms.Cast<Form>(), f => f.Text == modGlobalConstants.PRODUCT_NAME + " Error");
            }
        }
    }
}
