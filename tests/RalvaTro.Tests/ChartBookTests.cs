/*
 * Sets up the application's global objects over a temp folder that holds three daily IBM bars. It
 * then drives the main MDI form with simulated right-clicks and menu clicks. The test checks that
 * the chart book's popup adds a chart of the selected symbol and that the Test menu's chart book
 * run logs each step.
 */
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DravoNo;
using VTCore100;
using Xunit;

namespace RalvaTro.Tests
{
    public class ChartBookTests : IDisposable
    {
        private readonly string msFolder = Path.Combine(Path.GetTempPath(), "ChartBookTests" + Guid.NewGuid().ToString("N"));

        public ChartBookTests()
        {
            // Removes VelmeVik.otd from the application folder so that each run starts without
            // that file.
            File.Delete(Path.Combine(VTUtility100.modAppUtils.AppPath, "VelmeVik.otd"));
            Directory.CreateDirectory(msFolder);
            // Three rows, so the chart opened later is expected to hold three bars.
            File.WriteAllLines(Path.Combine(msFolder, "IBM.csv"), new[] { "2024-01-10,,100,104,99,103,1000", "2024-01-11,,103,105,101,102,1000", "2024-01-12,,102,106,100,105,1000" });
            modOTError.InitError(msFolder, "Test.log");
            // The globals are set in dependency order: the DP manager is built on the data server,
            // which reads the temp folder.
            VTProcess100.modMain.goDataServer = new VTProcess100.CDataServer(msFolder);
            VTProcess100.modMain.goDPMgr = new VTProcess100.CDPMgr(VTProcess100.modMain.goDataServer, new VTProcess100.CSymbolMgr());
            VTVotingEngine100.modVotingEngine.goSecurity = new VTVotingEngine100.CSecurity();
            VTUtility100.modUtilityMain.goGlobals = new VTUtility100.CGlobals();
            modCore.goTransform = new CTransform();
            modCore.goTransform.LoadUserPreferences(false);
            modCore.goUserInterface = new CUserInterface();
            modCore.goUserInterface.LoadUserPreferences();
        }

        /// <summary>
        /// Points the error log out of the folder before deleting the folder, Test.log included.
        /// </summary>
        public void Dispose()
        {
            modOTError.InitError(Path.GetTempPath(), "RalvaTro.Tests.log");
            Directory.Delete(msFolder, true);
        }

        /// <summary>
        /// Calls the protected Control.OnMouseUp through reflection with a single right-button
        /// release at the point, so the control's mouse-up handlers run as they would for a real
        /// click.
        /// </summary>
        private static void RightClick(Control oMap, System.Drawing.Point oPoint)
        {
            typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(oMap, new object[] { new MouseEventArgs(MouseButtons.Right, 1, oPoint.X, oPoint.Y, 0) });
        }

        /// <summary>
        /// On the map a right-click on a symbol, then on the chart book, opens the book's popup,
        /// whose Add opens a chart of the symbol with its bars; Test &gt; Chart Book then runs the
        /// book's jobs and logs each step.
        /// </summary>
        [Fact]
        public void ChartBookPopupAddsAChartOfTheRightClickedSymbolAndTheTestMenuLogsEachStep()
        {
            var oWorld = new CWorld();
            oWorld.Load();
            CGroup oGroup = oWorld.Sectors[0].AddGroup("Software");
            oGroup.Symbols.Add("IBM");
            VTUtility100.modUtilityMain.goWorld = oWorld;
            oWorld.UpdateWorld(false);
            modMain.goConverted = new CMainController();
            using (var form = new mdiMain())
            {
                form.Show();
                MdiClient oMap = form.Controls.OfType<MdiClient>().Single();
                System.Drawing.Rectangle oCylinder = oGroup.CylinderBounds(0);
                // Clicks the centre of the group's first cylinder, which is expected to select its
                // symbol, IBM.
                RightClick(oMap, new System.Drawing.Point(oCylinder.X + oCylinder.Width / 2, oCylinder.Y + oCylinder.Height / 2));
                Assert.Equal("IBM", oWorld.SelectedSymbol);
                RightClick(oMap, new System.Drawing.Point(oWorld.Book.Bounds.X + 4, oWorld.Book.Bounds.Y + 4));
                Assert.True(form.mnuPopupChartBook.Visible);
                // The popup is closed first; PerformClick still runs the Add item's handler while
                // the popup is not open.
                form.mnuPopupChartBook.Close();
                form.mnuPopupChartBookAdd.PerformClick();

                CChart oChart = form.MdiChildren.OfType<frmChart>().Single().Chart;
                Assert.Equal("IBM", oChart.Symbol);
                Assert.Equal(3, oChart.Data.NumRec);
                Assert.Same(oChart, oWorld.Book.CurrentPage.Charts.Single());

                var oTest = (ToolStripMenuItem)form.MainMenuStrip.Items["mnuTest"];
                oTest.DropDownItems["mnuTestChartBook"].PerformClick();
                string sLog = File.ReadAllText(Path.Combine(msFolder, "Test.log"));
                Assert.Contains("Add: 'Page 2' holds IBM (Daily), 3 bars, window open: True", sLog);
                Assert.Contains("Rename: 'Test Page'", sLog);
                Assert.Contains("Delete: 2 pages, its chart closed: True, current page 'Page 2'", sLog);
                Assert.Contains("Delete: 1 pages, current page 'Page 1'", sLog);
                // The run closes the chart it added itself, leaving the right-clicked IBM chart as
                // the only chart window.
                Assert.Same(oChart, form.MdiChildren.OfType<frmChart>().Single().Chart);
            }
        }
    }
}
