/*
 * Exercises the map's right-click popup menus as a user would, over a world whose bars come from
 * CSV files in a private temporary folder. Each test builds an mdiMain and raises a right mouse-up
 * on the MDI area, a grid or a list by reflection. It then picks an item through Choose, which
 * answers any modal dialog the item opens from a timer tick. The constructor sets the process-wide
 * data server, managers, transform and user interface before any form exists. Tests check the
 * world in memory, then load a new CWorld to see what was saved.
 */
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
        /// <summary>
        /// xUnit builds the class anew for each test, so with the GUID suffix every test gets its
        /// own folder of bars and its own log.
        /// </summary>
        private readonly string msFolder = Path.Combine(Path.GetTempPath(), "MapPopupTests" + Guid.NewGuid().ToString("N"));
        /// <summary>
        /// The world every test acts on; it is also published as goWorld, so the form and the test
        /// see the same sectors, groups and clocks.
        /// </summary>
        private readonly CWorld moWorld;

        public MapPopupTests()
        {
            // Removing the settings file left in the application folder keeps settings from an
            // earlier run out of this one.
            File.Delete(Path.Combine(VTUtility100.modAppUtils.AppPath, "VelmeVik.otd"));
            Directory.CreateDirectory(msFolder);
            // Both symbols get the same three dated bars. The sixth field is the close, so after a
            // load the grid's Close column shows 105, the last bar's value.
            foreach (string sSymbol in new[] { "IBM", "MSFT" })
                File.WriteAllLines(Path.Combine(msFolder, sSymbol + ".csv"), new[] { "2024-01-10,,100,104,99,103,1000", "2024-01-11,,103,105,101,102,1000", "2024-01-12,,102,106,100,105,1000" });
            // Errors are logged to Test.log in the test folder; the clock test reads that file
            // back to find the firing message.
            modOTError.InitError(msFolder, "Test.log");
            // The data manager is built over this same server, so both read the CSV files written
            // above.
            VTProcess100.modMain.goDataServer = new VTProcess100.CDataServer(msFolder);
            VTProcess100.modMain.goDPMgr = new VTProcess100.CDPMgr(VTProcess100.modMain.goDataServer, new VTProcess100.CSymbolMgr());
            VTVotingEngine100.modVotingEngine.goSecurity = new VTVotingEngine100.CSecurity();
            // Transform and user interface load their preferences before the world exists; the
            // playback, legend and clock rectangles used below come from this user interface.
            modCore.goTransform = new CTransform();
            modCore.goTransform.LoadUserPreferences(false);
            modCore.goUserInterface = new CUserInterface();
            modCore.goUserInterface.LoadUserPreferences();
            // The world is loaded from the settings as they stand after the delete above; tests
            // add their groups later, through AddGroup or the sector popup.
            moWorld = new CWorld();
            moWorld.Load();
            VTUtility100.modUtilityMain.goWorld = moWorld;
            moWorld.UpdateWorld(false);
            modMain.goConverted = new CMainController();
        }

        public void Dispose()
        {
            // Logging is pointed back at the system temporary folder first, so later log writes no
            // longer target the folder deleted next.
            modOTError.InitError(Path.GetTempPath(), "RalvaTro.Tests.log");
            Directory.Delete(msFolder, true);
        }

        private static void RightClick(mdiMain form, Rectangle oBounds)
        {
            // The MDI client is the map's drawing surface. OnMouseUp is protected, so it is
            // invoked by reflection with the right button, two pixels inside the rectangle's
            // top-left corner, so the click lands on the item the rectangle describes and not on
            // its edge.
            MdiClient oMap = form.Controls.OfType<MdiClient>().Single();
            typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance)
                .Invoke(oMap, new object[] { new MouseEventArgs(MouseButtons.Right, 1, oBounds.X + 2, oBounds.Y + 2, 0) });
        }

        private static T Member<T>(object form, string sName)
        {
            // The name is looked up on frmDirectX, first as a field and then as a property, so
            // form must be a frmDirectX for GetValue to succeed.
            const BindingFlags ANY = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance;
            FieldInfo oField = typeof(frmDirectX).GetField(sName, ANY);
            return (T)(oField != null ? oField.GetValue(form) : typeof(frmDirectX).GetProperty(sName, ANY).GetValue(form));
        }

        /// <summary>Clicks the open popup's item; the dialog that it opens is answered (fields filled, then OK where it is still open).</summary>
        private static void Choose(mdiMain form, string sPopup, string sItem, Action<Form> oAnswer = null)
        {
            // The popup must already be open from the preceding right-click. It is closed before
            // its item is clicked, as a menu closes when an item is chosen.
            var oPopup = Member<ContextMenuStrip>(form, sPopup);
            Assert.True(oPopup.Visible, sPopup + " is open");
            oPopup.Close();
            // A WinForms timer ticks on this UI thread. It still fires while the dialog's own
            // modal loop runs inside PerformClick, which lets the test reach the dialog before the
            // click returns.
            using (var oTimer = new Timer { Interval = 100 })
            {
                oTimer.Tick += (s, e) =>
                {
                    // The last modal form open is taken as the dialog the item opened.
                    Form oDialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal);
                    if (oDialog == null)
                        return;
                    // The timer stops before answering, so only the first modal dialog an item
                    // opens is answered.
                    oTimer.Stop();
                    oAnswer(oDialog);
                    // The answer may already have closed the dialog itself, for example by
                    // clicking Save or Submit. The accept button is clicked only while the dialog
                    // is still shown.
                    if (oDialog.Visible)
                        ((Button)oDialog.AcceptButton).PerformClick();
                };
                // The timer runs only when there is an answer to give, so an item passed no answer
                // must open no dialog.
                if (oAnswer != null)
                    oTimer.Start();
                Member<ToolStripMenuItem>(form, sItem).PerformClick();
            }
        }

        /// <summary>Types the text into the dialog's first text box.</summary>
        private static Action<Form> Typing(string sText)
        {
            // Ordering by Top picks the text box nearest the top of the dialog, whatever the order
            // of the Controls collection.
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
                // Right-clicking the sector opens mnuPopupSector; its add dialog takes a group
                // name and a comma-separated symbol list, here turned into IBM and MSFT.
                RightClick(form, oSector.Bounds);
                Choose(form, "mnuPopupSector", "mnuPopupAddGroup", f => { f.Controls["txtName"].Text = "Software"; f.Controls["txtSymbols"].Text = "IBM, MSFT"; });
                CGroup oGroup = oSector.Groups.Single();
                Assert.Equal(new[] { "IBM", "MSFT" }, oGroup.Symbols);

                RightClick(form, oGroup.Bounds);
                Choose(form, "mnuPopupGroup", "mnuPopupRenameGroup", Typing("Tech"));
                RightClick(form, oGroup.Bounds);
                // The second rename gives an empty name, and the name stays Tech, so an empty
                // answer changes nothing.
                Choose(form, "mnuPopupGroup", "mnuPopupRenameGroup", Typing(""));
                Assert.Equal("Tech", oGroup.Name);

                // CylinderBounds(0) is the first symbol's cylinder. Right-clicking it selects IBM
                // as well as opening the group popup, so the remove item then takes out only that
                // symbol.
                RightClick(form, oGroup.CylinderBounds(0));
                Assert.Equal("IBM", moWorld.SelectedSymbol);
                Choose(form, "mnuPopupGroup", "mnuRemoveGroupOrSymbol");
                Assert.Equal(new[] { "MSFT" }, oGroup.Symbols);
                // A fresh CWorld loaded from the settings shows that the rename and the removal
                // were saved, not only applied in memory.
                var oSaved = new CWorld();
                oSaved.Load();
                Assert.Equal("Tech", oSaved.Sectors[0].Groups.Single().Name);
                Assert.Equal(new[] { "MSFT" }, oSaved.Sectors[0].Groups.Single().Symbols);

                // RightClick adds two to the corner, so this click lands two pixels inside the
                // group's right edge, outside any cylinder, and the same remove item now removes
                // the whole group.
                RightClick(form, new Rectangle(oGroup.Bounds.Right - 4, oGroup.Bounds.Y, 1, 1));
                Choose(form, "mnuPopupGroup", "mnuRemoveGroupOrSymbol");
                Assert.Empty(oSector.Groups);

                RightClick(form, oSector.Bounds);
                Choose(form, "mnuPopupSector", "mnuPopupRenameSector", Typing("Stocks"));
                Assert.Equal("Stocks", oSector.Name);
                RightClick(form, oSector.Bounds);
                Choose(form, "mnuPopupSector", "mnuPopupDeleteSector");
                // the last sector gone, the map has the default sector of a first start, and groups are added to it
                Assert.Equal("Default", moWorld.Sectors.Single().Name);
                // The group added to the new default sector is read back after a reload as that
                // sector's only group.
                RightClick(form, moWorld.Sectors[0].Bounds);
                Choose(form, "mnuPopupSector", "mnuPopupAddGroup", f => { f.Controls["txtName"].Text = "Software"; f.Controls["txtSymbols"].Text = "IBM"; });
                oSaved = new CWorld();
                oSaved.Load();
                Assert.Equal("Software", oSaved.Sectors.Single().Groups.Single().Name);
            }
        }
            /// <summary>A right-click on the grid view, on the column's header (nRow -1) or on its cell of the line.</summary>
        private static void RightClickGrid(DataGridView oView, string sColumn, int nRow)
        {
            // For a header (nRow below zero), the column's displayed rectangle is used, whose top
            // is the header row; for a line, the cell's rectangle is used. A point four pixels in
            // from the corner lands inside either.
            Rectangle oCell = nRow < 0 ? oView.GetColumnDisplayRectangle(oView.Columns[sColumn].Index, false) : oView.GetCellDisplayRectangle(oView.Columns[sColumn].Index, nRow, false);
            // OnMouseUp is protected, so it is reached by reflection, as on the map.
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
            // AddGroup puts each symbol on its own grid line, in order: IBM on row 0 and MSFT on
            // row 1, as the checks below rely on.
            moWorld.AddGroup(moWorld.Sectors[0], "Tech", new[] { "IBM", "MSFT" });
            using (var form = new mdiMain())
            {
                form.Show();
                DataGridView oView = moWorld.Grid.View;
                // Right-clicking the Close header opens the column popup with Close's item
                // checked, since the column is shown; Remove then hides the column that was
                // right-clicked.
                RightClickGrid(oView, "Close", -1);
                Assert.True(Member<ToolStripMenuItem>(form, "CloseToolStripMenuItem").Checked);
                Choose(form, "mnuPopupColumns", "mnuPopupColumnsRemove");
                Assert.False(oView.Columns["Close"].Visible);
                var oSaved = new CWorld();
                oSaved.Load();
                Assert.False(oSaved.Grid.IsShown("Close"));
                // The Open header is right-clicked only to reopen the popup; choosing
                // CloseToolStripMenuItem shows Close again, whichever header was clicked.
                RightClickGrid(oView, "Open", -1);
                Choose(form, "mnuPopupColumns", "CloseToolStripMenuItem");
                Assert.True(oView.Columns["Close"].Visible);
                RightClickGrid(oView, "Open", -1);
                // The item's caption is changed before it is chosen; the column it shows takes
                // that caption as its header text.
                Member<ToolStripMenuItem>(form, "mnuPopupColumnsLTime1").Text = "Weekly";
                Choose(form, "mnuPopupColumns", "mnuPopupColumnsLTime1");
                Assert.True(oView.Columns["LTime1"].Visible);
                Assert.Equal("Weekly", oView.Columns["LTime1"].HeaderText);

                // No bars are loaded yet, so Close is empty until Load All Data.
                Assert.Null(oView.Rows[0].Cells["Close"].Value);
                RightClickGrid(oView, "Symbol", 0);
                Assert.Equal("IBM", moWorld.SelectedSymbol);
                Choose(form, "mnuPopupData", "mnuPopupLoadAllData");
                // Row 1, MSFT, shows 105, its last close, although IBM was the symbol
                // right-clicked, so the load covers every symbol.
                Assert.Equal(105f, oView.Rows[1].Cells["Close"].Value);
                // A fourth bar with close 109 is appended to IBM's file. Reload re-reads only the
                // selected IBM, so row 0 becomes 109 while MSFT stays at 105.
                File.AppendAllText(Path.Combine(msFolder, "IBM.csv"), "2024-01-15,,105,110,104,109,1000\n");
                RightClickGrid(oView, "Symbol", 0);
                Choose(form, "mnuPopupData", "mnuPopupReload");
                Assert.Equal(109f, oView.Rows[0].Cells["Close"].Value);
                Assert.Equal(105f, oView.Rows[1].Cells["Close"].Value);
            }
        }

        /// <summary>A right-click at a point of the map (the main window's MDI area).</summary>
        private static void RightClickAt(mdiMain form, Point oAt)
        {
            // RightClick adds two to the rectangle's corner, so starting two back makes the click
            // land exactly on oAt.
            RightClick(form, new Rectangle(oAt.X - 2, oAt.Y - 2, 1, 1));
        }

        private static Color MapPixel(mdiMain form, Point oAt)
        {
            // The whole MDI area is drawn into a bitmap and one pixel is read, so a test can
            // compare the map's colour at a point before and after a change.
            MdiClient oMap = form.Controls.OfType<MdiClient>().Single();
            using (var oShot = new Bitmap(oMap.Width, oMap.Height))
            {
                oMap.DrawToBitmap(oShot, new Rectangle(Point.Empty, oMap.Size));
                return oShot.GetPixel(oAt.X, oAt.Y);
            }
        }

        private static void WaitFor(Func<bool> fnDone)
        {
            // Messages are pumped every 10 ms until the condition holds or ten seconds pass. A
            // timeout returns silently, leaving the caller's assertions to fail. DoEvents lets the
            // form's timers run on this thread.
            DateTime dLimit = DateTime.Now.AddSeconds(10);
            while (!fnDone() && DateTime.Now < dLimit)
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(10);
            }
        }

        /// <summary>
        /// The playback's control: its speed set in Properties, Play moves the map's bar on, Pause
        /// holds it, Stop shows the last bars again; the items that apply are enabled. A date
        /// bookmarked is kept and gone to. In lab mode the bar starts at the lab's start date and is
        /// the program's market date. Played to the last bar, it pauses there and the map shows it paused.
        /// </summary>
        [Fact]
        public void PlaybackPlaysPausesAndStopsTheMapsBar()
        {
            // Fresh globals for this test; the lab-mode flag and OT_Now are read from them below.
            VTUtility100.modUtilityMain.goGlobals = new VTUtility100.CGlobals();
            moWorld.AddGroup(moWorld.Sectors[0], "Tech", new[] { "IBM" });
            using (var form = new mdiMain())
            {
                form.Show();
                CPlayback oPlayback = moWorld.Playback;
                // The playback control's rectangle comes from the user interface, and a point four
                // pixels in from its corner lies on the control.
                Point oControl = new Point(((CUserInterface)modCore.goUserInterface).PlaybackBounds.X + 4, ((CUserInterface)modCore.goUserInterface).PlaybackBounds.Y + 4);
                RightClickAt(form, oControl);
                // Properties takes the interval as typed text, and the 300 becomes the playback's
                // Interval.
                Choose(form, "mnuPopupPlayback", "mnuPopupPlaybackProperties", Typing("300"));
                Assert.Equal(300, oPlayback.Interval);
                RightClickAt(form, oControl);
                // Before Play, nothing is playing, so Pause is disabled.
                Assert.False(form.mnuPopupPlaybackPause.Enabled);
                Choose(form, "mnuPopupPlayback", "mnuPopupPlaybackPlay");
                // Play starts at the first bar's date, 10 January; the wait then lets the timer
                // move it on to the 11th.
                Assert.Equal(new DateTime(2024, 1, 10), oPlayback.CurrentDate);
                WaitFor(() => oPlayback.CurrentDate == new DateTime(2024, 1, 11));
                RightClickAt(form, oControl);
                Assert.True(form.mnuPopupPlaybackPause.Enabled);
                Choose(form, "mnuPopupPlayback", "mnuPopupPlaybackPause");
                // The date held by Pause is read again after a pause with messages pumped, and
                // must not have moved.
                DateTime? dHeld = oPlayback.CurrentDate;
                System.Threading.Thread.Sleep(100);
                Application.DoEvents();
                Assert.Equal(dHeld, oPlayback.CurrentDate);
                RightClickAt(form, oControl);
                Choose(form, "mnuPopupPlayback", "mnuPopupPlaybackStop");
                // Stop clears the current date instead of leaving it at the paused bar.
                Assert.Null(oPlayback.CurrentDate);
                RightClickAt(form, oControl);
                // The bookmark dialog adds 11 January and is then accepted. Going to the bookmark
                // sets the playback's date, and the reload shows the single bookmark was saved.
                Choose(form, "mnuPopupPlayback", "mnuPopupPlaybackBookmarks", f => { ((DateTimePicker)f.Controls["dtpDate"]).Value = new DateTime(2024, 1, 11); ((Button)f.Controls["cmdAdd"]).PerformClick(); });
                Assert.Equal(new DateTime(2024, 1, 11), oPlayback.CurrentDate);
                var oSaved = new CWorld();
                oSaved.Load();
                Assert.Equal(new[] { new DateTime(2024, 1, 11) }, oSaved.Playback.Bookmarks);

                RightClickAt(form, oControl);
                // Lab mode starts at the date picked, so the playback and the globals' OT_Now both
                // report 11 January and LabModeBegin is set.
                Choose(form, "mnuPopupPlayback", "mnuPopupPlaybackLabmode", f => ((DateTimePicker)f.Controls["dtpStartDate"]).Value = new DateTime(2024, 1, 11));
                Assert.True(VTUtility100.modUtilityMain.goGlobals.LabModeBegin);
                Assert.Equal(new DateTime(2024, 1, 11), oPlayback.CurrentDate);
                Assert.Equal(new DateTime(2024, 1, 11), VTUtility100.modUtilityMain.goGlobals.OT_Now());
                RightClickAt(form, oControl);
                // The item is checked while lab mode is on. Choosing it again turns lab mode off
                // and clears the playback's date.
                Assert.True(form.mnuPopupPlaybackLabmode.Checked);
                Choose(form, "mnuPopupPlayback", "mnuPopupPlaybackLabmode");
                Assert.False(VTUtility100.modUtilityMain.goGlobals.LabModeBegin);
                Assert.Null(oPlayback.CurrentDate);

                CPlayback.enuPlaybackState nDrawn = CPlayback.enuPlaybackState.Stopped;
                // Each paint of the MDI area records the playback state at that moment, so the
                // test knows what the map last drew, not only the current state.
                form.Controls.OfType<MdiClient>().Single().Paint += (s, e) => nDrawn = oPlayback.State;
                RightClickAt(form, oControl);
                Choose(form, "mnuPopupPlayback", "mnuPopupPlaybackPlay");
                // Played from 10 January over three bars, the playback reaches the 12th, the last
                // bar, and pauses. The wait also needs a paint made after the pause.
                WaitFor(() => oPlayback.State == CPlayback.enuPlaybackState.Paused && nDrawn == CPlayback.enuPlaybackState.Paused);
                Assert.Equal(new DateTime(2024, 1, 12), oPlayback.CurrentDate);
                Assert.Equal(CPlayback.enuPlaybackState.Paused, nDrawn);
            }
        }

        /// <summary>The colour bar's popup shows the multiplier; the one given colours the symbols from then on and is kept.</summary>
        [Fact]
        public void TransformMultiplierRecoloursTheMap()
        {
            int[] anColors = null;
            // The continuous colour bar is computed into a new array, which the user interface is
            // given as the colours it maps values to.
            modCore.goTransform.CalculateContinuousColorBar(true, ref anColors);
            modCore.goUserInterface.SetTranslateColors(anColors);
            CGroup oGroup = moWorld.AddGroup(moWorld.Sectors[0], "Tech", new[] { "IBM" });
            // IBM's data is requested before the form opens, so the cylinder drawn below has bars
            // behind it.
            CWorld.SymbolData("IBM");
            using (var form = new mdiMain())
            {
                form.Show();
                Rectangle oCylinder = oGroup.CylinderBounds(0);
                // The point at the cylinder's horizontal middle, six pixels below its top, is the
                // body whose colour should change.
                Point oBody = new Point(oCylinder.X + oCylinder.Width / 2, oCylinder.Y + 6);
                Color oBefore = MapPixel(form, oBody);
                Rectangle oLegend = ((CUserInterface)modCore.goUserInterface).LegendBounds;
                RightClickAt(form, new Point(oLegend.X + 4, oLegend.Y + 4));
                // The item's caption carries the current multiplier, 20 before any change.
                Assert.Equal("Edit Transform Multiplier (20)", form.mnuPopupEditTransformMultiplier.Text);
                // The multiplier is set to 40 and accepted; the same pixel then differs, and the
                // reload shows 40 was saved.
                Choose(form, "mnuPopupTransformMultiplier", "mnuPopupEditTransformMultiplier", f => ((NumericUpDown)f.Controls["nudMultiplier"]).Value = 40);
                Assert.NotEqual(oBefore, MapPixel(form, oBody));
                var oSaved = new CWorld();
                oSaved.Load();
                Assert.Equal(40f, oSaved.TransformMultiplier.Multiplier);
            }
        }

        /// <summary>
        /// A clock made with New Clock (its kind kept in the clocks' library) silenced, disabled,
        /// enabled again with Enable All, its zone set in Properties so that it fires; a clock of the
        /// library's kind added on another symbol through Add Clocks, then removed.
        /// </summary>
        [Fact]
        public void LeadingIndicatorClocksAreMadeSetFiredAndRemoved()
        {
            // Fresh globals with GeometryServer on, and a fresh core library, for this test.
            VTUtility100.modUtilityMain.goGlobals = new VTUtility100.CGlobals { GeometryServer = true };
            VTUtility100.modUtilityMain.goOTUtility = new CCoreLib("Default");
            // The clock library is the Clocks folder under the application folder. It is emptied
            // so the file check after New Clock cannot be met by a file from an earlier run.
            string sLibrary = Path.Combine(VTUtility100.modAppUtils.AppPath, "Clocks");
            if (Directory.Exists(sLibrary))
                Directory.Delete(sLibrary, true);
            using (var form = new mdiMain())
            {
                form.Show();
                var oUI = (CUserInterface)modCore.goUserInterface;
                // This point lies in the clocks area but on no clock, so Properties, which acts on
                // a clock, is disabled there.
                Point oBeside = new Point(oUI.ClocksBounds.X + 4, oUI.ClocksBounds.Y + 4);
                RightClickAt(form, oBeside);
                Assert.False(form.mnuPopupLeadingIndicatorProperties.Enabled);
                // New Clock takes a symbol and a period count. The clock is named RSI(2) IBM, and
                // its kind is saved as Clocks/RSI(2)/Clock.ini.
                Choose(form, "mnuPopupLeadingIndicator", "mnuPopupLeadingIndicatorNewClock", f => { f.Controls["txtSymbol"].Text = "IBM"; ((NumericUpDown)f.Controls["nudPeriods"]).Value = 2; });
                CClock oClock = moWorld.Clocks.Items.Single();
                Assert.Equal("RSI(2) IBM", oClock.Name);
                Assert.True(File.Exists(Path.Combine(sLibrary, "RSI(2)", "Clock.ini")));

                // ClockBounds(0) is the first clock's own rectangle, so this point right-clicks
                // that clock.
                Point oOnClock = new Point(oUI.ClockBounds(0).X + 4, oUI.ClockBounds(0).Y + 4);
                RightClickAt(form, oOnClock);
                Choose(form, "mnuPopupLeadingIndicator", "mnuPopupLeadingIndicatorSilence");
                RightClickAt(form, oOnClock);
                Assert.True(form.mnuPopupLeadingIndicatorSilence.Checked);
                // Silence shows checked on the next right-click. The Enable item, chosen on an
                // enabled clock, disables it, and Update then returns false.
                Choose(form, "mnuPopupLeadingIndicator", "mnuPopupLeadingIndicatorEnable");
                Assert.False(oClock.Enabled);
                Assert.False(oClock.Update());
                RightClickAt(form, oBeside);
                // Enable All, chosen from the empty part of the area, turns the clock back on.
                Choose(form, "mnuPopupLeadingIndicator", "mnuPopupLeadingIndicatorEnableAll");
                Assert.True(oClock.Enabled);
                RightClickAt(form, oOnClock);
                // Properties sets the upper level to 50. The clock then fires without further
                // input, so the test waits for FiredAt before checking that it blinks and that the
                // firing was logged.
                Choose(form, "mnuPopupLeadingIndicator", "mnuPopupLeadingIndicatorProperties", f => ((NumericUpDown)f.Controls["nudUpper"]).Value = 50);
                WaitFor(() => oClock.FiredAt != default(DateTime));
                Assert.True(oClock.Blinking());
                Assert.Contains("Clock RSI(2) IBM fired", File.ReadAllText(Path.Combine(msFolder, "Test.log")));

                RightClickAt(form, oBeside);
                // The popup is opened only so that its Add Clocks items take captions from the
                // library, RSI(2) in the first, and is closed at once.
                form.mnuPopupLeadingIndicator.Close();
                Assert.Equal("RSI(2)", form.mnuPopupLeadingIndicatorAddClock0.Text);
                // Choose requires an open popup, so a timer of this test's own answers the
                // frmSymbol dialog with MSFT, looking for that form's type and not for any modal
                // form.
                var oTimer = new Timer { Interval = 100 };
                oTimer.Tick += (s, e) =>
                {
                    var oDialog = Application.OpenForms.OfType<frmSymbol>().FirstOrDefault();
                    if (oDialog == null) return;
                    oTimer.Stop();
                    oDialog.Controls["txtSymbol"].Text = "MSFT";
                    ((Button)oDialog.AcceptButton).PerformClick();
                };
                oTimer.Start();
                form.mnuPopupLeadingIndicatorAddClock0.PerformClick();
                oTimer.Dispose();
                // The library's kind placed on MSFT is added after IBM's clock.
                Assert.Equal(new[] { "RSI(2) IBM", "RSI(2) MSFT" }, moWorld.Clocks.Items.Select(c => c.Name));
                var oSaved = new CWorld();
                oSaved.Load();
                // The reload shows the first clock kept silenced, with its upper level of 50.
                Assert.True(oSaved.Clocks.Items[0].Silenced);
                Assert.Equal(50f, oSaved.Clocks.Items[0].Upper);

                RightClickAt(form, oOnClock);
                // Remove Clock, chosen on the first clock, leaves only MSFT's.
                Choose(form, "mnuPopupLeadingIndicator", "mnuPopupLeadingIndicatorRemoveClock");
                Assert.Equal("RSI(2) MSFT", moWorld.Clocks.Items.Single().Name);
            }
        }

        /// <summary>
        /// A correlated group (the symbol and the feed's symbol whose closes follow it best), a group
        /// of a symbol's option contracts (the test starts behind the options licence check), and a
        /// symbol added to the watch list.
        /// </summary>
        [Fact]
        public void CorrelatedAndOptionGroupsAreAddedAndASymbolJoinsTheWatchList()
        {
            // XOM's closes of 100, 104 and 99 move against IBM's 103, 102 and 105, while MSFT's
            // bars are identical to IBM's. So with a count of one the correlated group is expected
            // to be IBM and MSFT.
            File.WriteAllLines(Path.Combine(msFolder, "XOM.csv"), new[] { "2024-01-10,,100,104,99,100,1000", "2024-01-11,,103,105,101,104,1000", "2024-01-12,,102,106,100,99,1000" });
            // Thirty daily bars ending today, alternating between two levels. For i = 0, 29 days
            // back, the open is 99.5, the high 101, the low 99 and the close 100; each odd i adds
            // i % 2 * 2 = 2 to all four.
            File.WriteAllLines(Path.Combine(msFolder, "AAA.csv"), Enumerable.Range(0, 30).Select(i => string.Format("{0:yyyy-MM-dd},,{1},{2},{3},{4},1000", DateTime.Today.AddDays(i - 29), 99.5 + i % 2 * 2, 101 + i % 2 * 2, 99 + i % 2 * 2, 100 + i % 2 * 2)));
            // The options path is given globals, a download object over the test folder, tracing,
            // security and a batch download with a Database folder in the test folder.
            // EntitledForOptions is set before the options data manager is made.
            VTUtility100.modUtilityMain.goGlobals = new VTUtility100.CGlobals();
            VTUtility100.modUtilityMain.goOTUtility = new CCoreLib("Default");
            VTUtility100.modUtilityMain.goOmniDataDownload = new OmniDataDownload.COmniDataDownload(msFolder);
            VTUtility100.modUtilityMain.goOptionsDataTracing = new VTUtility100.CTracing("OptionsData");
            MivoLor.modNSDataMain.goSecurity = new VTVotingEngine100.CSecurity();
            new MivoLor.CBatchDownload().Initialize(Path.Combine(msFolder, "Database"), "", "", false);
            VTUtility100.modUtilityMain.goGlobals.EntitledForOptions = true;
            VTUtility100.modUtilityMain.goOptionsDataManager = new MivoLor.COptionsDataManager();
            // The My Symbols folder is cleared, so the watch list read below holds only the symbol
            // added here.
            string sMySymbols = Path.Combine(VTUtility100.modAppUtils.AppPath, "My Symbols");
            if (Directory.Exists(sMySymbols))
                Directory.Delete(sMySymbols, true);
            CSector oSector = moWorld.Sectors[0];
            using (var form = new mdiMain())
            {
                form.Show();
                RightClick(form, oSector.Bounds);
                // A count of 1 asks for one symbol besides IBM, and the group is named after IBM.
                Choose(form, "mnuPopupSector", "mnuPopupAddCorrelatedGroup", f => { f.Controls["txtSymbol"].Text = "IBM"; ((NumericUpDown)f.Controls["nudCount"]).Value = 1; });
                Assert.Equal("IBM Correlated", oSector.Groups[0].Name);
                Assert.Equal(new[] { "IBM", "MSFT" }, oSector.Groups[0].Symbols);

                RightClick(form, oSector.Bounds);
                // The option group for AAA is named after it and holds 20 symbols.
                Choose(form, "mnuPopupSector", "mnuPopupAddOptionGroup", Typing("AAA"));
                Assert.Equal("AAA Options", oSector.Groups[1].Name);
                Assert.Equal(20, oSector.Groups[1].Symbols.Count);

                // CylinderBounds(1) is the correlated group's second cylinder, MSFT.
                RightClick(form, oSector.Groups[0].CylinderBounds(1));
                Assert.Equal("MSFT", moWorld.SelectedSymbol);
                Choose(form, "mnuPopupGroup", "mnuPopupAddToWatchList");
                // A static list named Watch List is read back; its one entry has MSFT as symbol
                // and the group it came from as sub-group.
                var oWatchList = new MivoLor.CSymbolList("Watch List") { ListType = MivoLor.enuListType.enuStaticSymbolList };
                MivoLor.TypeSymbol[] atListed = null;
                int nListed = 0;
                Assert.True(oWatchList.GetSymbols(ref atListed, ref nListed, false));
                Assert.Equal("MSFT/IBM Correlated", atListed[0].sSymbol + "/" + atListed[0].sSubGroup);
                Assert.Equal(1, nListed);
            }
        }

        /// <summary>
        /// Alerts made through the group popup are listed right of the map; the alerts' popup there
        /// deletes the fired ones (once agreed), then the one right-clicked.
        /// </summary>
        [Fact]
        public void AlertsAreAddedAndTheFiredOnesDeleted()
        {
            // The brokerage database path uses backslashes, which are turned into the platform's
            // separator before the file is deleted, so the alert manager starts without an earlier
            // database.
            File.Delete(EvveRen.CDBUtils.BrokerageDBPath().Replace('\\', Path.DirectorySeparatorChar));
            VTUtility100.modUtilityMain.goGlobals = new VTUtility100.CGlobals();
            VTUtility100.modUtilityMain.goOTUtility = new CCoreLib("Default");
            // A plottable's prog ID is split at its first dot: the part before it names the
            // assembly, and the whole ID names the type, so "Lib.CFoo" is type Lib.CFoo from
            // assembly Lib.
            DravoNo.modMain.gdelCreatePlottable = sProgId => (CPlottableBase)Activator.CreateInstance(sProgId.Substring(0, sProgId.IndexOf('.')), sProgId).Unwrap();
            VTPatternEngine100.modMain.goPatternMgr = new VTPatternEngine100.CPatternManager();
            VTUtility100.modUtilityMain.goVote = new VTProcess100.CAnalyzeServer(VTProcess100.modMain.goDataServer, VTPatternEngine100.modMain.goPatternMgr);
            var oManager = new VTBrokerageEngine100.CAlertManager(VTUtility100.modUtilityMain.goOTUtility, VTProcess100.modMain.goDataServer, null);
            VTUtility100.modUtilityMain.goAlertManager = oManager;
            CGroup oGroup = moWorld.AddGroup(moWorld.Sectors[0], "Tech", new[] { "IBM", "MSFT" });
            // The alert form's controls are nested, so Find searches all descendants. The pattern
            // alert is saved with sound and message box off, through the form's own Save.
            Action<Form> oPatternAlert = f =>
            {
                ((RadioButton)f.Controls.Find("optPattern", true)[0]).Checked = true;
                ((CheckBox)f.Controls.Find("chkPlaySound", true)[0]).Checked = false;
                ((CheckBox)f.Controls.Find("chkMsgBox", true)[0]).Checked = false;
                ((Button)f.Controls.Find("cmdSave", true)[0]).PerformClick();
            };
            using (var form = new mdiMain())
            {
                form.Show();
                // One alert per symbol: cylinder 0 is IBM and cylinder 1 is MSFT.
                for (int i = 0; i < 2; i++)
                {
                    RightClick(form, oGroup.CylinderBounds(i));
                    Choose(form, "mnuPopupGroup", "mnuPopupFLAddAlert", oPatternAlert);
                }
                Assert.Equal(new[] { "IBM", "MSFT" }, oManager.Alerts().Select(a => a.Symbol));
                // IBM's alert is marked triggered by hand, and ShowAlerts refreshes the list,
                // whose third column then reads Fired for it.
                oManager.Alerts()[0].Status = IAlertManager.enuAlertStatus.Alert_Triggered;
                form.ShowAlerts();
                ListView oList = form.AlertsList;
                Assert.Equal("Fired", oList.Items[0].SubItems[2].Text);

                // The right-click lands on MSFT's line, yet Delete All Fired removes IBM's fired
                // alert; the empty answer lets Choose accept the confirmation.
                Rectangle oLine = oList.Items[1].Bounds;
                typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(oList, new object[] { new MouseEventArgs(MouseButtons.Right, 1, oLine.X + 4, oLine.Y + 4, 0) });
                Choose(form, "mnuPopupAlerts", "mnuPopupAlertsDeleteAllFired", f => { });
                Assert.Equal(new[] { "MSFT" }, oManager.Alerts().Select(a => a.Symbol));
                oLine = oList.Items[0].Bounds;
                typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(oList, new object[] { new MouseEventArgs(MouseButtons.Right, 1, oLine.X + 4, oLine.Y + 4, 0) });
                Assert.Equal(oManager.Alerts()[0].AlertID, form.SelectedAlertID);
                Choose(form, "mnuPopupAlerts", "mnuPopupAlertsDelete", f => { });
                Assert.Empty(oManager.Alerts());
                Assert.Empty(oList.Items);
            }
            oManager.Dispose();
        }

        /// <summary>
        /// A position held in the default account shows in the grid's Position column; its popup
        /// there shows its properties and closes it through the trade-plan manager (once confirmed).
        /// </summary>
        [Fact]
        public void APositionInTheGridIsShownAndClosed()
        {
            string sApp = VTUtility100.modAppUtils.AppPath;
            // Broker files from earlier runs are removed. The empty IBM.ticks gives the data
            // server a tick file to follow once it is connected.
            File.Delete(Path.Combine(sApp, "Brokerage.vtd"));
            File.Delete(Path.Combine(sApp, "PaperBroker.dat"));
            File.WriteAllText(Path.Combine(msFolder, "IBM.ticks"), "");
            DravoNo.modMain.goProcess = new CProcessStatus();
            VTUtility100.modUtilityMain.goGlobals = new VTUtility100.CGlobals();
            VTUtility100.modUtilityMain.goOTUtility = new CCoreLib("Default");
            VTProcess100.modMain.goAnalyzeServer = new VTProcess100.CAnalyzeServer(VTProcess100.modMain.goDataServer, new VTPatternEngine100.CPatternManager());
            VTTradePlanEngine100.modTradePlanEngine.goSecurity = new VTVotingEngine100.CSecurity();
            var oBrokerManager = new VTBrokerageEngine100.CBrokerManager(VTProcess100.modMain.goDPMgr, VTProcess100.modMain.goAnalyzeServer, VTUtility100.modUtilityMain.goOTUtility);
            VTUtility100.modUtilityMain.goBrokerManager = oBrokerManager;
            oBrokerManager.Initialize(null, VTProcess100.modMain.goDPMgr, null, null, null, null, null, null, 0);
            IBrokerClient oBroker = oBrokerManager.DefaultBroker;
            string sAccount = oBroker.DefaultAccount.AccountName;
            moWorld.AddGroup(moWorld.Sectors[0], "Tech", new[] { "IBM" });
            CWorld.SymbolData("IBM");
            string sToken = null;
            // A market buy of 100 IBM through the default broker's default account; the order's
            // token is filled in on return.
            Assert.True(oBroker.PlaceOrder(new CTypePlaceOrderDetails { sAccountName = sAccount, sSymbol = "IBM", sCountry = "US", sExchange = "", nSymbolType = enuSymbolType.enuSymbolTypeStock,
                nOrderAction = IOrder.enuOrderAction.enuBuy, nOrderType = IOrder.enuOrderType.enuMarket, nOrderTIF = IOrder.enuTimeInForce.enuDay, fQuantity = 100 }, ref sToken));
            // Connecting starts the feed. The appended tick lets the market order fill, and the
            // wait ends when the world reports a position for IBM.
            VTProcess100.modMain.goDataServer.Connect();
            try
            {
                File.AppendAllText(Path.Combine(msFolder, "IBM.ticks"), "2024-01-12 15:00:00,106,100\n");
                WaitFor(() => CWorld.Position("IBM") != null);
                using (var form = new mdiMain())
                {
                    form.Show();
                    DataGridView oView = moWorld.Grid.View;
                    RightClickGrid(oView, "Open", -1);
                    // Showing the Position column puts the held quantity, 100, on IBM's line.
                    Choose(form, "mnuPopupColumns", "mnuPopupColumnsPosition");
                    Assert.Equal(100f, oView.Rows[0].Cells["Position"].Value);
                    RightClickGrid(oView, "Position", 0);
                    string sQuantity = null;
                    // The properties dialog's lbl2 holds the position's quantity as text.
                    Choose(form, "mnuPopupPositions", "mnuPopupPositionsProperties", f => sQuantity = f.Controls["lbl2"].Text);
                    Assert.Equal("100", sQuantity);
                    RightClickGrid(oView, "Position", 0);
                    // The close dialog sends its order through cmdSubmit; a further tick lets that
                    // order fill, and the position goes.
                    Choose(form, "mnuPopupPositions", "mnuPopupPositionsClosePosition", f => ((Button)f.Controls.Find("cmdSubmit", true)[0]).PerformClick());
                    File.AppendAllText(Path.Combine(msFolder, "IBM.ticks"), "2024-01-12 15:01:00,107,100\n");
                    WaitFor(() => CWorld.Position("IBM") == null);
                    Assert.Null(CWorld.Position("IBM"));
                }
            }
            finally
            {
                // Shutdown, disconnect and clearing the global run even when an assertion fails,
                // so the broker and the feed do not outlive the test.
                oBrokerManager.Shutdown();
                VTProcess100.modMain.goDataServer.Disconnect();
                VTUtility100.modUtilityMain.goBrokerManager = null;
            }
        }
    }
}
