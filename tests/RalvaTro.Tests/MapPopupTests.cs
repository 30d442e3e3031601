using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DravoNo;
using VTCore100;
using Xunit;

namespace RalvaTro.Tests
{
    /// <summary>The map's popup menus as a user reaches them: a right-click on the map, an item, its dialog answered.</summary>
    public class MapPopupTests : IDisposable
    {
        private readonly string msFolder = Path.Combine(Path.GetTempPath(), "MapPopupTests" + Guid.NewGuid().ToString("N"));
        private readonly CWorld moWorld;

        public MapPopupTests()
        {
            File.Delete(Path.Combine(VTUtility100.modAppUtils.AppPath, "VelmeVik.otd"));
            Directory.CreateDirectory(msFolder);
            foreach (string sSymbol in new[] { "IBM", "MSFT" })
                File.WriteAllLines(Path.Combine(msFolder, sSymbol + ".csv"), new[] { "2024-01-10,,100,104,99,103,1000", "2024-01-11,,103,105,101,102,1000", "2024-01-12,,102,106,100,105,1000" });
            modOTError.InitError(msFolder, "Test.log");
            VTProcess100.modMain.goDataServer = new VTProcess100.CDataServer(msFolder);
            VTProcess100.modMain.goDPMgr = new VTProcess100.CDPMgr(VTProcess100.modMain.goDataServer, new VTProcess100.CSymbolMgr());
            VTVotingEngine100.modVotingEngine.goSecurity = new VTVotingEngine100.CSecurity();
            modCore.goTransform = new CTransform();
            modCore.goTransform.LoadUserPreferences(false);
            modCore.goUserInterface = new CUserInterface();
            modCore.goUserInterface.LoadUserPreferences();
            moWorld = new CWorld();
            moWorld.Load();
            VTUtility100.modUtilityMain.goWorld = moWorld;
            moWorld.UpdateWorld(false);
            modMain.goConverted = new CMainController();
        }

        public void Dispose()
        {
            modOTError.InitError(Path.GetTempPath(), "RalvaTro.Tests.log");
            Directory.Delete(msFolder, true);
        }

        private static void RightClick(mdiMain form, Rectangle oBounds)
        {
            MdiClient oMap = form.Controls.OfType<MdiClient>().Single();
            typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(oMap, new object[] { new MouseEventArgs(MouseButtons.Right, 1, oBounds.X + 2, oBounds.Y + 2, 0) });
        }

        private static T Member<T>(object form, string sName)
        {
            const BindingFlags ANY = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance;
            FieldInfo oField = typeof(frmDirectX).GetField(sName, ANY);
            return (T)(oField != null ? oField.GetValue(form) : typeof(frmDirectX).GetProperty(sName, ANY).GetValue(form));
        }

        /// <summary>Clicks the open popup's item; the dialog that it opens is answered (fields filled, then OK).</summary>
        private static void Choose(mdiMain form, string sPopup, string sItem, Action<Form> oAnswer = null)
        {
            var oPopup = Member<ContextMenuStrip>(form, sPopup);
            Assert.True(oPopup.Visible, sPopup + " is open");
            oPopup.Close();
            using (var oTimer = new Timer { Interval = 100 })
            {
                oTimer.Tick += (s, e) =>
                {
                    Form oDialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal);
                    if (oDialog == null)
                        return;
                    oTimer.Stop();
                    oAnswer(oDialog);
                    ((Button)oDialog.AcceptButton).PerformClick();
                };
                if (oAnswer != null)
                    oTimer.Start();
                Member<ToolStripMenuItem>(form, sItem).PerformClick();
            }
        }

        /// <summary>Types the text into the dialog's first text box.</summary>
        private static Action<Form> Typing(string sText)
        {
            return f => f.Controls.OfType<TextBox>().OrderBy(t => t.Top).First().Text = sText;
        }

        /// <summary>
        /// A group added to the sector through its dialog, renamed (an empty name changes nothing),
        /// a symbol and then the group removed, the sector renamed and deleted: each kept by the map.
        /// </summary>
        [Fact]
        public void SectorAndGroupPopupsAddRenameAndRemove()
        {
            using (var form = new mdiMain())
            {
                form.Show();
                CSector oSector = moWorld.Sectors[0];
                RightClick(form, oSector.Bounds);
                Choose(form, "mnuPopupSector", "mnuPopupAddGroup", f => { f.Controls["txtName"].Text = "Software"; f.Controls["txtSymbols"].Text = "IBM, MSFT"; });
                CGroup oGroup = oSector.Groups.Single();
                Assert.Equal(new[] { "IBM", "MSFT" }, oGroup.Symbols);

                RightClick(form, oGroup.Bounds);
                Choose(form, "mnuPopupGroup", "mnuPopupRenameGroup", Typing("Tech"));
                RightClick(form, oGroup.Bounds);
                Choose(form, "mnuPopupGroup", "mnuPopupRenameGroup", Typing(""));
                Assert.Equal("Tech", oGroup.Name);

                RightClick(form, oGroup.CylinderBounds(0));
                Assert.Equal("IBM", moWorld.SelectedSymbol);
                Choose(form, "mnuPopupGroup", "mnuRemoveGroupOrSymbol");
                Assert.Equal(new[] { "MSFT" }, oGroup.Symbols);
                var oSaved = new CWorld();
                oSaved.Load();
                Assert.Equal("Tech", oSaved.Sectors[0].Groups.Single().Name);
                Assert.Equal(new[] { "MSFT" }, oSaved.Sectors[0].Groups.Single().Symbols);

                RightClick(form, new Rectangle(oGroup.Bounds.Right - 4, oGroup.Bounds.Y, 1, 1));
                Choose(form, "mnuPopupGroup", "mnuRemoveGroupOrSymbol");
                Assert.Empty(oSector.Groups);

                RightClick(form, oSector.Bounds);
                Choose(form, "mnuPopupSector", "mnuPopupRenameSector", Typing("Stocks"));
                Assert.Equal("Stocks", oSector.Name);
                RightClick(form, oSector.Bounds);
                Choose(form, "mnuPopupSector", "mnuPopupDeleteSector");
                Assert.Empty(moWorld.Sectors);
            }
        }
            /// <summary>A right-click on the grid view, on the column's header (nRow -1) or on its cell of the line.</summary>
        private static void RightClickGrid(DataGridView oView, string sColumn, int nRow)
        {
            Rectangle oCell = nRow < 0 ? oView.GetColumnDisplayRectangle(oView.Columns[sColumn].Index, false) : oView.GetCellDisplayRectangle(oView.Columns[sColumn].Index, nRow, false);
            typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(oView, new object[] { new MouseEventArgs(MouseButtons.Right, 1, oCell.X + 4, oCell.Y + 4, 0) });
        }

        /// <summary>
        /// The grid view's header menu hides the column right-clicked and shows it again, kept in the
        /// settings; a time frame's column takes its item's caption. A line's data menu loads every
        /// symbol's bars, and Reload reads the symbol's file again.
        /// </summary>
        [Fact]
        public void GridColumnsAreHiddenAndShownAndItsDataLoadedAndReloaded()
        {
            moWorld.AddGroup(moWorld.Sectors[0], "Tech", new[] { "IBM", "MSFT" });
            using (var form = new mdiMain())
            {
                form.Show();
                DataGridView oView = moWorld.Grid.View;
                RightClickGrid(oView, "Close", -1);
                Assert.True(Member<ToolStripMenuItem>(form, "CloseToolStripMenuItem").Checked);
                Choose(form, "mnuPopupColumns", "mnuPopupColumnsRemove");
                Assert.False(oView.Columns["Close"].Visible);
                var oSaved = new CWorld();
                oSaved.Load();
                Assert.False(oSaved.Grid.IsShown("Close"));
                RightClickGrid(oView, "Open", -1);
                Choose(form, "mnuPopupColumns", "CloseToolStripMenuItem");
                Assert.True(oView.Columns["Close"].Visible);
                RightClickGrid(oView, "Open", -1);
                Member<ToolStripMenuItem>(form, "mnuPopupColumnsLTime1").Text = "Weekly";
                Choose(form, "mnuPopupColumns", "mnuPopupColumnsLTime1");
                Assert.True(oView.Columns["LTime1"].Visible);
                Assert.Equal("Weekly", oView.Columns["LTime1"].HeaderText);

                Assert.Null(oView.Rows[0].Cells["Close"].Value);
                RightClickGrid(oView, "Symbol", 0);
                Assert.Equal("IBM", moWorld.SelectedSymbol);
                Choose(form, "mnuPopupData", "mnuPopupLoadAllData");
                Assert.Equal(105f, oView.Rows[1].Cells["Close"].Value);
                File.AppendAllText(Path.Combine(msFolder, "IBM.csv"), "2024-01-15,,105,110,104,109,1000\n");
                RightClickGrid(oView, "Symbol", 0);
                Choose(form, "mnuPopupData", "mnuPopupReload");
                Assert.Equal(109f, oView.Rows[0].Cells["Close"].Value);
                Assert.Equal(105f, oView.Rows[1].Cells["Close"].Value);
            }
        }
    }
}
