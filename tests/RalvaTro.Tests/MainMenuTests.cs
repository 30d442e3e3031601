using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using DravoNo;
using VTCore100;
using VTUtility100;
using Xunit;

namespace RalvaTro.Tests
{
    /// <summary>The main window's View, Tools, Help and Test menus as a user reaches them: an item, its dialog answered.</summary>
    public class MainMenuTests : IDisposable
    {
        private readonly string msFolder = Path.Combine(Path.GetTempPath(), "MainMenuTests" + Guid.NewGuid().ToString("N"));
        private readonly CWorld moWorld;
        private readonly CGroup moGroup;
        private readonly mdiMain moForm;

        public MainMenuTests()
        {
            File.Delete(Path.Combine(modAppUtils.AppPath, "VelmeVik.otd"));
            File.Delete(Path.Combine(modAppUtils.AppPath, "Database", modGlobalConstants.WEBINI_FILE));
            Directory.CreateDirectory(msFolder);
            // IBM gaps up on its last bar, MSFT down.
            File.WriteAllLines(Path.Combine(msFolder, "IBM.csv"), new[] { "2024-01-10,,100,104,99,103,1000", "2024-01-11,,106,110,105,109,1000" });
            File.WriteAllLines(Path.Combine(msFolder, "MSFT.csv"), new[] { "2024-01-10,,100,104,99,103,1000", "2024-01-11,,96,98,94,95,1000" });
            modOTError.InitError(msFolder, "Test.log");
            DravoNo.modMain.gdelCreatePlottable = sProgId => (CPlottableBase)Activator.CreateInstance(sProgId.Substring(0, sProgId.IndexOf('.')), sProgId).Unwrap();
            modUtilityMain.goGlobals = new CGlobals { goIni = new CIni(Path.Combine(modAppUtils.AppPath, "VelmeVik.otd")) };
            modUtilityMain.goOTUtility = new CCoreLib("Default");
            VTProcess100.modMain.goDataServer = new VTProcess100.CDataServer(msFolder);
            VTProcess100.modMain.goDPMgr = new VTProcess100.CDPMgr(VTProcess100.modMain.goDataServer, new VTProcess100.CSymbolMgr());
            VTProcess100.modMain.goAnalyzeServer = new VTProcess100.CAnalyzeServer(VTProcess100.modMain.goDataServer, new VTPatternEngine100.CPatternManager());
            VTVotingEngine100.modVotingEngine.goSecurity = new VTVotingEngine100.CSecurity();
            modCore.goTransform = new CTransform();
            modCore.goTransform.LoadUserPreferences(false);
            modCore.goUserInterface = new CUserInterface();
            modCore.goUserInterface.LoadUserPreferences();
            moWorld = new CWorld();
            moWorld.Load();
            moGroup = moWorld.Sectors[0].AddGroup("Software");
            moGroup.Symbols.AddRange(new[] { "IBM", "MSFT" });
            moWorld.Sectors[0].AddGroup("Hardware");
            modUtilityMain.goWorld = moWorld;
            moWorld.UpdateWorld(false);
            modMain.goConverted = new CMainController();
            moForm = new mdiMain();
            modUtilityMain.goMainWindow = new CWindowInfo(moForm);
            moForm.Show();
        }

        public void Dispose()
        {
            moForm.Dispose();
            modUtilityMain.goGlobals.goIni.Dispose();
            modOTError.InitError(Path.GetTempPath(), "RalvaTro.Tests.log");
            Directory.Delete(msFolder, true);
        }

        private ToolStripMenuItem Item(string sName)
        {
            return Items(moForm.MainMenuStrip.Items).Single(i => i.Name == sName);
        }

        private static IEnumerable<ToolStripMenuItem> Items(ToolStripItemCollection colItems)
        {
            return colItems.OfType<ToolStripMenuItem>().ToList().SelectMany(i => new[] { i }.Concat(Items(i.DropDownItems)).ToList());
        }

        /// <summary>
        /// Clicks the item; each dialog that it opens in turn is answered by the next of aoAnswers
        /// (which fills it in or reads it and closes it), then accepted when it is still open.
        /// </summary>
        private void Click(string sItem, params Action<Form>[] aoAnswers)
        {
            var colAnswers = new Queue<Action<Form>>(aoAnswers);
            Form oAnswered = null;
            bool bToAccept = false;
            using (var oTimer = new System.Windows.Forms.Timer { Interval = 100 })
            {
                oTimer.Tick += (s, e) =>
                {
                    if (bToAccept)
                    {
                        // The dialog is answered on one tick and accepted on the next, as a user would.
                        bToAccept = false;
                        if (!oAnswered.IsDisposed && oAnswered.Visible && oAnswered.AcceptButton != null)
                            oAnswered.AcceptButton.PerformClick();
                        return;
                    }
                    Form oDialog = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Modal && f.Visible && f != oAnswered);
                    if (oDialog == null || colAnswers.Count == 0)
                        return;
                    oAnswered = oDialog;
                    colAnswers.Dequeue()(oDialog);
                    bToAccept = true;
                };
                oTimer.Start();
                Item(sItem).PerformClick();
            }
            Assert.Empty(colAnswers);
        }

        /// <summary>The text of a message box (Mono's message box draws it).</summary>
        private static string MessageText(Form oMessage)
        {
            return (string)oMessage.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(oMessage);
        }

        private static void TypeFileName(Form oDialog, string sFileName)
        {
            oDialog.Controls.OfType<ComboBox>().Single(c => c.GetType() == typeof(ComboBox) && c.DropDownStyle == ComboBoxStyle.DropDown).Text = sFileName;
        }

        private void MouseOnMap(string sEvent, MouseButtons nButton, int nX, int nY)
        {
            MdiClient oMap = moForm.Controls.OfType<MdiClient>().Single();
            typeof(Control).GetMethod(sEvent, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(oMap, new object[] { new MouseEventArgs(nButton, 1, nX, nY, 0) });
        }

        private void DragGroup(int nDX, int nDY)
        {
            int nX = moGroup.Bounds.X + 2, nY = moGroup.Bounds.Y + 2;
            MouseOnMap("OnMouseDown", MouseButtons.Left, nX, nY);
            MouseOnMap("OnMouseMove", MouseButtons.Left, nX + nDX, nY + nDY);
            MouseOnMap("OnMouseUp", MouseButtons.Left, nX + nDX, nY + nDY);
        }

        private static CUserInterface KeptSettings()
        {
            var oKept = new CUserInterface();
            oKept.LoadUserPreferences();
            return oKept;
        }

        /// <summary>
        /// View: Playback Feature hides the playback's control and Patterns Feature the patterns, each
        /// kept and unchecked, Reset shows them again;
        /// List shows the symbol that gapped up, List 2 the one that gapped down while it is
        /// visible; Check Speed says how long the map took to draw.
        /// </summary>
        [Fact]
        public void ViewSwitchesTheFeaturesResetsThemListsTheAnalysedSymbolsAndTimesTheMap()
        {
            foreach (string sSymbol in new[] { "IBM", "MSFT" })
                VTProcess100.modMain.goAnalyzeServer.Analyze(CWorld.SymbolData(sSymbol), 1);

            var oUI = (CUserInterface)modCore.goUserInterface;
            Assert.False(oUI.PlaybackBounds.IsEmpty);
            Click("mnuViewPlaybackFeature");
            Assert.True(oUI.PlaybackBounds.IsEmpty);
            Assert.False(KeptSettings().PlaybackFeature);
            Assert.True(Item("mnuViewPatternsFeature").Checked);
            Click("mnuViewPatternsFeature");
            Assert.False(KeptSettings().PatternsFeature);
            Assert.False(Item("mnuViewPatternsFeature").Checked);
            Click("mnuViewReset");
            Assert.True(KeptSettings().PatternsFeature && KeptSettings().PlaybackFeature);
            Assert.True(Item("mnuViewPatternsFeature").Checked && Item("mnuViewPlaybackFeature").Checked);
            Assert.False(oUI.PlaybackBounds.IsEmpty);

            Click("mnuViewList");
            Click("mnuViewList2");
            frmSymbolList[] aoLists = moForm.MdiChildren.OfType<frmSymbolList>().OrderBy(f => f.IsSecondList).ToArray();
            Assert.Equal(new[] { "IBM", "None", "Long" }, aoLists[0].Rows().Single());
            Assert.Equal(new[] { "MSFT", "None", "Short" }, aoLists[1].Rows().Single());
            Assert.True(KeptSettings().FocusList2Visible);
            aoLists[1].Close();
            Assert.False(KeptSettings().FocusList2Visible);

            string sMessage = null;
            Click("mnuViewCheckSpeed", f => sMessage = MessageText(f));
            Assert.Matches(@"^The map was drawn in \d+\.\d ms\.$", sMessage);
        }

        /// <summary>View &gt; Brokerage: the paper broker's accounts, orders and positions, each in its window.</summary>
        [Fact]
        public void BrokerageShowsTheBrokersAccountsOrdersAndPositions()
        {
            File.Delete(Path.Combine(modAppUtils.AppPath, "Brokerage.vtd"));
            File.Delete(Path.Combine(modAppUtils.AppPath, "PaperBroker.dat"));
            DravoNo.modMain.goProcess = new CProcessStatus();
            VTTradePlanEngine100.modTradePlanEngine.goSecurity = VTVotingEngine100.modVotingEngine.goSecurity;
            var oBroker = new VTBrokerageEngine100.CBrokerManager(VTProcess100.modMain.goDPMgr, VTProcess100.modMain.goAnalyzeServer, modUtilityMain.goOTUtility);
            modUtilityMain.goBrokerManager = oBroker;
            oBroker.Initialize(null, VTProcess100.modMain.goDPMgr, null, null, null, null, null, null, 0);
            try
            {
                var colShown = new List<string>();
                Action<Form> oRead = f => { colShown.Add(f.Text + ": " + f.Controls.OfType<TextBox>().Single().Text); f.Close(); };
                Click("mnuViewBrokerage", oRead, oRead, oRead);
                Assert.Equal(3, colShown.Count);
                Assert.Matches("^Paper Broker - Accounts: .+: cash ", colShown[0]);
                Assert.StartsWith("Paper Broker - Orders: ", colShown[1]);
                Assert.StartsWith("Paper Broker - Positions: ", colShown[2]);
            }
            finally
            {
                oBroker.Shutdown();
            }
        }

        /// <summary>
        /// Tools: a group dragged on the map keeps its place; the places backed up to a file, the
        /// group dragged again, restored from the file and reset to the automatic layout; the
        /// geometry server's flag is kept and its items follow it; Import Prior Settings reads
        /// another install's settings into the map.
        /// </summary>
        [Fact]
        public void ToolsBackUpRestoreAndResetTheGroupsLocationFollowTheGeometryServerAndImportSettings()
        {
            System.Drawing.Point oAutomatic = moGroup.Bounds.Location;
            DragGroup(40, 30);
            System.Drawing.Point oPlaced = moGroup.Bounds.Location;
            Assert.Equal(new System.Drawing.Point(oAutomatic.X + 40, oAutomatic.Y + 30), oPlaced);
            var oRead = new CWorld();
            oRead.Load();
            Assert.Equal(moGroup.Location, oRead.Sectors[0].Groups[0].Location);

            string sFile = "Groups Location " + Guid.NewGuid().ToString("N") + ".ini";
            Click("mnuEditBackupGroupsLocation", f => TypeFileName(f, sFile));
            DragGroup(20, 10);
            Assert.NotEqual(oPlaced, moGroup.Bounds.Location);
            Click("mnuEditRestoreGroupsLocation", f => TypeFileName(f, sFile));
            Assert.Equal(oPlaced, moGroup.Bounds.Location);
            File.Delete(Path.Combine(modAppUtils.AppPath, sFile));
            Click("mnuEditResetGroupsLocation");
            Assert.Equal(oAutomatic, moGroup.Bounds.Location);
            Assert.Null(moGroup.Location);

            Assert.True(modUtilityMain.goGlobals.GeometryServer);
            Click("mnuToolsDisableGeometryServer");
            Item("mnuTools").PerformClick();
            Assert.False(modUtilityMain.goGlobals.GeometryServer);
            Assert.False(modUtilityMain.goGlobals.goIni.LoadData("Clocks", "GeometryServer", true));
            Assert.True(Item("mnuToolsEnableGeometryServer").Enabled);
            Assert.False(Item("mnuToolsDisableGeometryServer").Enabled);
            Click("mnuToolsEnableGeometryServer");
            Item("mnuTools").PerformClick();
            Assert.True(modUtilityMain.goGlobals.GeometryServer);
            Assert.False(Item("mnuToolsEnableGeometryServer").Enabled);

            // An earlier install whose map has one sector, hides the patterns and draws groups apart.
            string sPrior = Path.Combine(msFolder, "Prior");
            Directory.CreateDirectory(sPrior);
            var oPrior = new CIni(Path.Combine(sPrior, "VelmeVik.otd"));
            oPrior.SaveData("World", "Sectors", 1);
            oPrior.SaveData("World", "Sector1", "Earlier");
            oPrior.SaveData("Map", "PatternsFeature", false);
            oPrior.SaveData("Map", "GroupSpacingX", 55);
            oPrior.Dispose();
            Click("mnuToolsImportPriorSettings", f => f.Controls["txtFolder"].Text = sPrior);
            Assert.Equal("Earlier", moWorld.Sectors.Single().Name);
            Assert.False(((CUserInterface)modCore.goUserInterface).PatternsFeature);
            Assert.Equal(55, modCore.goUserInterface.GroupSpacingX);
        }

        /// <summary>
        /// Help: with no web settings a link says that there is no address, with an address of a
        /// file that nothing can open it says so; Registration keeps the user ID and password where
        /// the Elite services read them.
        /// </summary>
        [Fact]
        public void HelpOpensTheWebSettingsAddressesOrSaysWhyNotAndRegistrationKeepsTheAccount()
        {
            string sMessage = null;
            Click("mnuHelpForum", f => sMessage = MessageText(f));
            Assert.StartsWith("The web settings (", sMessage);
            Assert.EndsWith(") name no address for Forum.", sMessage);

            Directory.CreateDirectory(Path.Combine(modAppUtils.AppPath, "Database"));
            File.WriteAllText(Path.Combine(modAppUtils.AppPath, "Database", modGlobalConstants.WEBINI_FILE), "[URLS]\r\nTutorials=Help/Missing Tutorials.pdf\r\n");
            Click("mnuHelpTutorials", f => sMessage = MessageText(f));
            Assert.Equal("No program could open " + Path.Combine(modAppUtils.AppPath, "Help/Missing Tutorials.pdf") + ".", sMessage);

            Click("mnuHelpRegistration", f => { f.Controls["txtUserID"].Text = "trader"; f.Controls["txtPassword"].Text = "secret"; });
            Assert.Equal("trader", modUtilityMain.goGlobals.goIni.LoadData("Registration", "UserID", string.Empty));
            Assert.Equal("secret", modUtilityMain.goGlobals.goIni.LoadData("Registration", "Password", string.Empty));
        }

        /// <summary>
        /// Test: the locale set to international writes numbers otherwise and is reset to English;
        /// ErrorHandling LoadSave Unsolved logs its error; Data Feeds logs each step and whether it
        /// held.
        /// </summary>
        [Fact]
        public void TestMenuSwitchesTheLocaleReachesLoadSaveAndLogsEachStepOfARun()
        {
            CultureInfo oBefore = Thread.CurrentThread.CurrentCulture;
            try
            {
                Click("mnuTestLocaleSetToInternational");
                Assert.Equal("1.234,5", 1234.5.ToString("N1"));
                Click("mnuTestLocaleResetToEnglish");
                Assert.Equal("en-US", Thread.CurrentThread.CurrentCulture.Name);
                Assert.Equal("1,234.5", 1234.5.ToString("N1"));
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = oBefore;
                CultureInfo.DefaultThreadCurrentCulture = null;
                CultureInfo.DefaultThreadCurrentUICulture = null;
            }

            Click("mnuTestErrorHandlingLoadSaveUnsolved");
            Assert.Contains("ERROR -2: Testing error handling", File.ReadAllText(modOTError.LogFile));

            Click("mnuTestDataFeeds");
            string sLog = File.ReadAllText(modOTError.LogFile);
            Assert.Contains("Test Data Feeds: Initialize Datafeed: the feed is connected, Initialize Datafeed disabled and Disconnect enabled: held", sLog);
            Assert.Contains("Test Data Feeds: Load All Data: 2 of the 2 symbols have bars: held", sLog);
            Assert.Contains("Test Data Feeds: end, 5 steps, 0 failed", sLog);
            Assert.False(VTProcess100.modMain.goDataServer.Connected);
        }

        /// <summary>Test &gt; Sizing: Check Speed holds while the map is drawn, and is logged as not held while the window is hidden and the map not drawn.</summary>
        [Fact]
        public void SizingLogsCheckSpeedAsNotHeldWhenTheMapIsNotDrawn()
        {
            Click("mnuTestSizing");
            moForm.Hide();
            Click("mnuTestSizing");
            string[] asCheckSpeed = File.ReadAllLines(modOTError.LogFile).Where(l => l.Contains("Test Sizing: Check Speed: the map drawn in ")).ToArray();
            Assert.Equal(2, asCheckSpeed.Length);
            Assert.EndsWith(" ms: held", asCheckSpeed[0]);
            Assert.EndsWith(" ms: FAILED", asCheckSpeed[1]);
        }
    }
}
