using Microsoft.VisualBasic;
using System.Linq;
using System.Windows.Forms;
using DravoNo;
using VTCore100;
using VTUtility100;

namespace RalvaTro
{
    /// <summary>
    /// The controller behind the main window (modMain.goConverted): the menu code of the main
    /// window, kept under its menu handler names. mdiMain and frmDirectX forward every menu click to
    /// the member of the same name, and the member does the job. Each job belongs to the part that
    /// does it (data feed, alerts, positions, chart books, clocks, playback, the tests, ...) and is
    /// joined here as that part comes into the build; until then the member does nothing.
    /// </summary>
    public partial class CMainController
    {
        // Main menu: View
        /// <summary>List: the main focus list (the symbols with a long signal or pattern), opened or brought to the front.</summary>
        public void mnuViewListClick()
        {
            ShowList(false);
        }

        /// <summary>List 2: the second focus list (the symbols with a short signal or pattern), opened or brought to the front.</summary>
        public void mnuViewList2Click()
        {
            ShowList(true);
        }

        private static frmSymbolList ShowList(bool bSecond)
        {
            frmSymbolList oList = Application.OpenForms.OfType<frmSymbolList>().FirstOrDefault(f => f.IsSecondList == bSecond);
            if (oList == null)
            {
                oList = new frmSymbolList(bSecond) { MdiParent = MainWindow() };
                oList.Show();
            }
            oList.Activate();
            return oList;
        }

        /// <summary>Brokerage: the broker manager's account, order and position information, each in its window.</summary>
        public void mnuViewBrokerageClick()
        {
            IBrokerManager oBroker = modUtilityMain.goBrokerManager;
            oBroker.ShowAccountInfo();
            oBroker.ShowOrderInfo();
            oBroker.ShowPositionInfo();
        }

        /// <summary>View &gt; Quick Trade: the trade plan manager's Quick Trade window, for the default broker's account.</summary>
        public void mnuViewQuickTradeClick()
        {
            modUtilityMain.goBrokerManager?.TradePlanManager?.ShowQuickTrade(null);
        }

        /// <summary>View &gt; Positions: the default broker's orders and positions, with the pending orders of its trade plans.</summary>
        public void mnuViewPositionsClick()
        {
            (modUtilityMain.goBrokerManager?.TradePlanManager as VTTradePlanEngine100.CTradePlanManager)?.ShowPositions();
        }

        /// <summary>View &gt; Fulcrum Manager: the list of the default broker's active and expired fulcrums.</summary>
        public void mnuViewFulcrumManagerClick()
        {
            IBrokerManager oBroker = modUtilityMain.goBrokerManager;
            if (oBroker == null || oBroker.TradePlanManager == null || oBroker.TradePlanManager.FulcrumManager == null) return;
            oBroker.TradePlanManager.FulcrumManager.ShowFulcrumList();
        }

        private static CUserInterface UserInterface()
        {
            return (CUserInterface)modCore.goUserInterface;
        }

        /// <summary>Playback Feature: the map shows its playback feature, or no longer; kept in the settings.</summary>
        public void mnuViewPlaybackFeatureClick()
        {
            UserInterface().PlaybackFeature = !UserInterface().PlaybackFeature;
            ViewChanged();
        }

        /// <summary>Patterns Feature: the map shows the patterns found on its symbols, or no longer; kept in the settings.</summary>
        public void mnuViewPatternsFeatureClick()
        {
            UserInterface().PatternsFeature = !UserInterface().PatternsFeature;
            ViewChanged();
        }

        private static void ViewChanged()
        {
            UserInterface().SaveUserPreferences();
            UserInterface().Render();
            UpdateViewItems();
        }

        /// <summary>Reset: the map's view (its features and the second list) back to its default.</summary>
        public void mnuViewResetClick()
        {
            UserInterface().ResetView();
            UpdateViewItems();
        }

        /// <summary>The View menu's feature items are checked as the map shows the features.</summary>
        private static void UpdateViewItems()
        {
            foreach (mdiMain oMain in Application.OpenForms.OfType<mdiMain>())
                UpdateViewItems(oMain);
        }

        public static void UpdateViewItems(mdiMain oMain)
        {
            if (!(modCore.goUserInterface is CUserInterface))
                return;
            oMain.mnuViewPlaybackFeature.Checked = UserInterface().PlaybackFeature;
            oMain.mnuViewPatternsFeature.Checked = UserInterface().PatternsFeature;
        }

        /// <summary>Check Speed: the map is laid out and drawn once in full, and a message says how long that took.</summary>
        public void mnuViewCheckSpeedClick()
        {
            double fMilliseconds = TimeRedraw();
            MessageBox.Show(modLocalize.TL("The map was drawn in %1 ms.", fMilliseconds.ToString("0.0")), modLocalize.TL("Check Speed"), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>The milliseconds that one full redraw of the map takes: its layout and its drawing in the main window.</summary>
        private static double TimeRedraw()
        {
            Control oMap = MainWindow().Controls.OfType<MdiClient>().First();
            var oWatch = System.Diagnostics.Stopwatch.StartNew();
            World().UpdateWorld(false);
            oMap.Refresh();
            oWatch.Stop();
            modOTError.Log("Check Speed: the map ({0} x {1}) was drawn in {2:0.0} ms", oMap.Width, oMap.Height, oWatch.Elapsed.TotalMilliseconds);
            return oWatch.Elapsed.TotalMilliseconds;
        }

        // Main menu: Tools (the data feed, the geometry server, the map's group layout, settings)
        /// <summary>
        /// The Tools menu opens: the data feed's items follow the feed, Enable and Disable Geometry
        /// Server the flag, Backup Groups Location needs groups on the map and Reset Groups
        /// Location a group placed by hand.
        /// </summary>
        public void mnuToolsClick()
        {
            UpdateDatafeedItems();
            bool bGeometryServer = modUtilityMain.goGlobals.GeometryServer;
            var oWorld = modUtilityMain.goWorld as CWorld;
            foreach (mdiMain oMain in Application.OpenForms.OfType<mdiMain>())
            {
                oMain.mnuToolsEnableGeometryServer.Enabled = !bGeometryServer;
                oMain.mnuToolsDisableGeometryServer.Enabled = bGeometryServer;
                oMain.mnuEditBackupGroupsLocation.Enabled = oWorld != null && oWorld.Sectors.Any(s => s.Groups.Count > 0);
                oMain.mnuEditResetGroupsLocation.Enabled = oWorld != null && oWorld.Sectors.Any(s => s.Groups.Any(g => g.Location.HasValue));
            }
        }

        /// <summary>Tools &gt; Initialize Datafeed: connects the data feed, which then brings the trades of the open symbols.</summary>
        public void mnuToolsInitializeDatafeedClick()
        {
            if (!VTProcess100.modMain.goDataServer.Connect())
                MessageBox.Show(modLocalize.TL("The data folder %1 does not exist.", VTProcess100.modMain.goDataServer.DataFolder),
                    modLocalize.TL("Initialize Datafeed"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            UpdateDatafeedItems();
        }

        /// <summary>Tools &gt; Disconnect: disconnects the data feed; the data ends with the bars it has.</summary>
        public void mnuToolsDisconnectClick()
        {
            VTProcess100.modMain.goDataServer.Disconnect();
            UpdateDatafeedItems();
        }

        /// <summary>Initialize Datafeed is enabled while the feed is disconnected, Disconnect while it is connected.</summary>
        private static void UpdateDatafeedItems()
        {
            bool bConnected = VTProcess100.modMain.goDataServer.Connected;
            foreach (Form oForm in Application.OpenForms)
            {
                mdiMain oMain = oForm as mdiMain;
                if (oMain == null) continue;
                oMain.mnuToolsInitializeDatafeed.Enabled = !bConnected;
                oMain.mnuToolsDisconnect.Enabled = bConnected;
            }
        }

        /// <summary>Enable Geometry Server: the geometry server computes the map's clocks from now on.</summary>
        public void mnuToolsEnableGeometryServerClick()
        {
            SetGeometryServer(true);
        }

        /// <summary>Disable Geometry Server: the map's clocks are no longer computed.</summary>
        public void mnuToolsDisableGeometryServerClick()
        {
            SetGeometryServer(false);
        }

        /// <summary>The program's geometry server flag (goGlobals.GeometryServer), which the map's clocks read; kept with them.</summary>
        private static void SetGeometryServer(bool bEnabled)
        {
            World().Clocks.GeometryServer = bEnabled;
        }

        /// <summary>
        /// Import Prior Settings: the settings of the earlier install whose folder the user picks
        /// (Import Prior Settings dialog) take the place of this install's; the map is read again
        /// from them and drawn.
        /// </summary>
        public void mnuToolsImportPriorSettingsClick()
        {
            using (var oForm = new frmImportSettings())
            {
                if (oForm.ShowDialog() != DialogResult.OK)
                    return;
                string sError = null;
                if (!frmImportSettings.ImportSettings(oForm.Folder, ref sError))
                {
                    MessageBox.Show(sError, modLocalize.TL("Import Prior Settings"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    return;
                }
            }
            ReloadSettings();
        }

        /// <summary>The map's look, its colours, its world and the chart book as the settings now hold them, drawn.</summary>
        private static void ReloadSettings()
        {
            UserInterface().LoadUserPreferences();
            modCore.goTransform.LoadUserPreferences(VTVotingEngine100.modVotingEngine.goSecurity.AuthorizedRT());
            int[] anColors = null;
            modCore.goTransform.CalculateContinuousColorBar(true, ref anColors);
            UserInterface().SetTranslateColors(anColors);
            World().Load();
            World().UpdateWorld(true);
            Book().Initialize(MainWindow());
            UpdateViewItems();
        }

        /// <summary>Tools &gt; Options: the Map Properties dialog, on the live map.</summary>
        public void mnuToolsOptionsClick()
        {
            using (var oForm = new VTCore100.frmEditMapProperties())
                oForm.ShowDialog();
        }

        private const string GROUPS_LOCATION_FILTER = "Groups location (*.ini)|*.ini|All files (*.*)|*.*";

        /// <summary>Backup Groups Location: the place of every group on the map is written to a file that the user picks.</summary>
        public void mnuEditBackupGroupsLocationClick()
        {
            using (var oDialog = new SaveFileDialog { Title = modLocalize.TL("Backup Groups Location"), Filter = GROUPS_LOCATION_FILTER, InitialDirectory = modAppUtils.AppPath, FileName = "Groups Location.ini" })
                if (oDialog.ShowDialog() == DialogResult.OK)
                    World().BackupGroupsLocation(oDialog.FileName);
        }

        /// <summary>Restore Groups Location: the groups take the places written in the file that the user picks.</summary>
        public void mnuEditRestoreGroupsLocationClick()
        {
            using (var oDialog = new OpenFileDialog { Title = modLocalize.TL("Restore Groups Location"), Filter = GROUPS_LOCATION_FILTER, InitialDirectory = modAppUtils.AppPath })
                if (oDialog.ShowDialog() == DialogResult.OK && World().RestoreGroupsLocation(oDialog.FileName) == 0)
                    MessageBox.Show(modLocalize.TL("%1 holds the place of no group on the map.", oDialog.FileName), modLocalize.TL("Restore Groups Location"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        /// <summary>Reset Groups Location: every group back to the automatic layout.</summary>
        public void mnuEditResetGroupsLocationClick()
        {
            World().ResetGroupsLocation();
        }

        // Main menu: Help
        /// <summary>Help &gt; About: the product's name, version and copyright.</summary>
        public void mnuHelpAboutClick()
        {
            MessageBox.Show(modGlobalConstants.PRODUCT_NAME_FULL + "\r\n" +
                modLocalize.TL("Version %1", modGlobalConstants.PRODUCT_VERSION_FULL) + "\r\n" +
                modGlobalConstants.COPYWRITE,
                modLocalize.TL("About %1", modGlobalConstants.PRODUCT_NAME),
                MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>The program's web settings file: the addresses of its help and of its web site (section URLS).</summary>
        private static string WebIniPath()
        {
            return modAppUtils.AppPath + EvveRen.CDBUtils.WebINIPath();
        }

        /// <summary>
        /// Opens the address or file (a file is named from the program's folder) that the web
        /// settings keep under sItem of section URLS, with the program the system gives it; a
        /// message says when the settings name none or nothing opens it.
        /// </summary>
        private static void OpenWebItem(string sItem, string sTitle)
        {
            string sAddress = CIni.LoadStringFromIni(WebIniPath(), "URLS", sItem, string.Empty);
            if (sAddress.Length == 0)
            {
                MessageBox.Show(modLocalize.TL("The web settings (%1) name no address for %2.", WebIniPath(), sTitle), sTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            if (!sAddress.Contains("://") && !System.IO.Path.IsPathRooted(sAddress))
                sAddress = System.IO.Path.Combine(modAppUtils.AppPath, sAddress);
            int nResult = CUtility.ShellExecute(0, "open", sAddress, string.Empty, string.Empty, 1);
            modOTError.Log("{0}: {1} opened: {2}", sTitle, sAddress, nResult > 32);
            if (nResult <= 32)
                MessageBox.Show(modLocalize.TL("No program could open %1.", sAddress), sTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        public void mnuHelpTutorialsClick()
        {
            OpenWebItem("Tutorials", modLocalize.TL("Tutorials"));
        }

        public void mnuHelpContentsClick()
        {
            OpenWebItem("Contents", modLocalize.TL("Contents"));
        }

        public void mnuHelpIndicatorsSystemsClick()
        {
            OpenWebItem("IndicatorsSystems", modLocalize.TL("Indicators & Systems"));
        }

        public void mnuHelpVelmeVikHomeClick()
        {
            OpenWebItem("VelmeVikHome", modLocalize.TL("VelmeVik Home"));
        }

        public void mnuHelpTechnicalSupportClick()
        {
            OpenWebItem("TechnicalSupport", modLocalize.TL("Technical Support"));
        }

        public void mnuHelpForumClick()
        {
            OpenWebItem("Forum", modLocalize.TL("Forum"));
        }

        public void mnuHelpNirvanaClubClick()
        {
            OpenWebItem("NirvanaClub", modLocalize.TL("Nirvana Club"));
        }

        /// <summary>
        /// Registration: the user ID and password of the user's account (Registration dialog),
        /// kept in the settings where the Elite services read them; no licence comes with them.
        /// </summary>
        public void mnuHelpRegistrationClick()
        {
            CIni oIni = modUtilityMain.goGlobals.goIni;
            using (var oForm = new frmNirvanaAccountSettings { UserID = oIni.LoadData("Registration", "UserID", string.Empty), Password = oIni.LoadData("Registration", "Password", string.Empty) })
            {
                if (oForm.ShowDialog() != DialogResult.OK)
                    return;
                oIni.SaveData("Registration", "UserID", oForm.UserID);
                oIni.SaveData("Registration", "Password", oForm.Password);
            }
        }

        // Main menu: Test, the diagnostic suite (the areas' runs are in CMainController.Test.cs)
        public void mnuTestAlertsClick()
        {
            RunArea("Alerts", TestAlerts);
        }

        /// <summary>All Full Run: every area in turn, those that open windows and write files too.</summary>
        public void mnuTestAllFullRunClick()
        {
            RunAreas(FullAreas());
        }

        /// <summary>All Short Run: in turn every area that leaves no window open and writes no file.</summary>
        public void mnuTestAllShortRunClick()
        {
            RunAreas(ShortAreas());
        }

        /// <summary>
        /// Test &gt; Chart Book: the chart book's popup jobs once, on a symbol of the map (the one
        /// right-clicked last, else the first on the map, else the first of the data feed), each
        /// step and whether it held in the program's log: a new page, a chart added, the layout
        /// copied to a new page, that page renamed, printed to a file and deleted, then the new
        /// page deleted.
        /// </summary>
        public void mnuTestChartBookClick()
        {
            RunArea("Chart Book", TestChartBook);
        }

        private void TestChartBook()
        {
            CBook oBook = Book();
            string sSymbol = TestSymbol();
            int nPages = oBook.Pages.Count;
            CPage oPage = oBook.NewPage();
            Step(string.Format("New Page: '{0}' is the current page of {1}", oPage.Name, oBook.Pages.Count), oBook.CurrentPage == oPage && oBook.Pages.Count == nPages + 1);
            CChart oChart = oBook.AddChart(sSymbol);
            if (!Step(oChart == null ? string.Format("Add: no bars for {0}", sSymbol) : string.Format("Add: '{0}' holds {1}, {2} bars, window open: {3}", oPage.Name, oChart.Caption(), oChart.Data.NumRec, oChart.Window != null),
                oChart != null && oPage.Charts.Contains(oChart) && oChart.Window != null))
            {
                oBook.DeletePage(oPage);
                return;
            }
            CPage oCopy = oBook.CopyLayout();
            Step(string.Format("Copy Layout: '{0}' holds {1} at {2}; '{3}' closed: {4}", oCopy.Name, string.Join(", ", oCopy.Charts.ConvertAll(c => c.Caption())), oCopy.Charts[0].Bounds, oPage.Name, oChart.Window == null),
                oCopy.Charts.Count == 1 && oCopy.Charts[0].Caption() == oChart.Caption() && oCopy.Charts[0].Bounds == oChart.Bounds && oChart.Window == null);
            string sName = modLocalize.TL("Test Page");
            oBook.RenamePage(oCopy, sName);
            Step(string.Format("Rename: '{0}'", oCopy.Name), oCopy.Name == sName);
            string sFile = System.IO.Path.Combine(modAppUtils.AppPath, "Prints", oCopy.Name + ".ps");
            try
            {
                PrintPage(oCopy, sFile);
                Step(string.Format("Print: {0} ({1} bytes)", sFile, new System.IO.FileInfo(sFile).Length), new System.IO.FileInfo(sFile).Length > 0);
            }
            catch (System.Exception ex)
            {
                Step("Print: " + ex.Message, false);
            }
            CChart oCopied = oCopy.Charts[0];
            oBook.DeletePage(oCopy);
            Step(string.Format("Delete: {0} pages, its chart closed: {1}, current page '{2}'", oBook.Pages.Count, oCopied.Window == null, oBook.CurrentPage?.Name),
                !oBook.Pages.Contains(oCopy) && oCopied.Window == null);
            oBook.DeletePage(oPage);
            Step(string.Format("Delete: {0} pages, current page '{1}'", oBook.Pages.Count, oBook.CurrentPage?.Name), oBook.Pages.Count == nPages);
        }

        /// <summary>
        /// Test &gt; Charting: a chart of the test symbol (see Test &gt; Chart Book) opens with its
        /// bars; a rectangle (VTGraphs100) over its last ten bars is drawn on it, dragged with the mouse by
        /// its top edge and drawn again; the broker manager's trade-plan plots are asked for it.
        /// Each step and whether it held go to the program's log; the chart stays open.
        /// </summary>
        public void mnuTestChartingClick()
        {
            RunArea("Charting", TestCharting);
        }

        private void TestCharting()
        {
            string sSymbol = TestSymbol();
            CChart oChart = CChart.OfSymbol(sSymbol);
            if (!Step("the bars of " + sSymbol, oChart != null))
                return;
            oChart.Bounds = new System.Drawing.Rectangle(Book().Bounds.Right + 10, Book().Bounds.Top, oChart.Bounds.Width, oChart.Bounds.Height);
            oChart.Open(MainWindow());
            oChart.Window.Refresh();
            CNSDPBase oDP = oChart.Data;
            TypeUserScale tScale = oChart.get_UserScales(enuScaleTypes.enuScaleDevice);
            Step(string.Format("{0} open with {1} bars, showing {2} (prices {3:0.##} to {4:0.##})", oChart.Caption(), oDP.NumRec, oChart.NumRec, tScale.tUserScale.fOriginY, tScale.tUserScale.fOriginY + tScale.tUserScale.fHeight),
                oChart.Window != null && oDP.NumRec > 0 && oChart.NumRec > 0);

            int nFirst = System.Math.Max(0, oDP.NumRec - 10), nLast = oDP.NumRec - 1;
            float fLow = float.MaxValue, fHigh = float.MinValue;
            for (int nRec = nFirst; nRec <= nLast; nRec++)
            {
                fLow = System.Math.Min(fLow, oDP.get_Low(nRec));
                fHigh = System.Math.Max(fHigh, oDP.get_High(nRec));
            }
            var oRectangle = new VTGraphs100.CDrawRectangle();
            oRectangle.SetProperties((short)VTGraphs100.enuOPProperties.Date1, oDP.get_Date(nFirst));
            oRectangle.SetProperties((short)VTGraphs100.enuOPProperties.Value1, fLow);
            oRectangle.SetProperties((short)VTGraphs100.enuOPProperties.Date2, oDP.get_Date(nLast));
            oRectangle.SetProperties((short)VTGraphs100.enuOPProperties.Value2, fHigh);
            oChart.AddGraph(oRectangle, enuPCDChartZone.enuChartZonePricePlot);
            oChart.Window.Refresh();
            Step(string.Format("Drawing object: {0} from {1:d} at {2} to {3:d} at {4}", oRectangle.Name, oDP.get_Date(nFirst), fLow, oDP.get_Date(nLast), fHigh), oChart.Graphs.Contains(oRectangle));

            // The mouse takes the rectangle by the middle of its top edge and drags it three bars right and 20 pixels down.
            float fX = 0, fY = 0;
            CScaling.ConvertCoordinates(tScale, true, (oDP.get_TBO(nFirst) + oDP.get_TBO(nLast)) / 2f, fHigh, ref fX, ref fY);
            int nX = (int)fX, nY = (int)fY;
            int nSpacing = (int)(tScale.tDevScale.fWidth / tScale.tUserScale.fWidth);
            bool bTaken = oChart.MouseDown(MouseButtons.Left, Keys.None, nX, nY);
            oChart.MouseMove(MouseButtons.Left, Keys.None, nX + 3 * nSpacing, nY + 20);
            oChart.MouseUp(MouseButtons.Left, Keys.None, nX + 3 * nSpacing, nY + 20);
            oChart.Window.Refresh();
            object oDate1 = oRectangle.GetProperties((short)VTGraphs100.enuOPProperties.Date1);
            Step(string.Format("Mouse: taken {0}; now from {1:d} at {2} to {3:d} at {4}, still on the chart: {5}", bTaken,
                oDate1, oRectangle.GetProperties((short)VTGraphs100.enuOPProperties.Value1),
                oRectangle.GetProperties((short)VTGraphs100.enuOPProperties.Date2), oRectangle.GetProperties((short)VTGraphs100.enuOPProperties.Value2),
                oChart.Graphs.Contains(oRectangle)), bTaken && !Equals(oDate1, oDP.get_Date(nFirst)) && oChart.Graphs.Contains(oRectangle));

            IBrokerManager oBroker = modUtilityMain.goBrokerManager;
            if (!Step("the broker manager", oBroker != null))
                return;
            int nWidth = oBroker.ChevronAreaWidth(oChart.ChartID, oChart, oDP);
            oChart.Window.Refresh();
            bool bDrawn = ((oBroker.TradePlanManager as VTTradePlanEngine100.CTradePlanManager)?[oChart.ChartID] as VTTradePlanEngine100.CTradePlanPlotManager)?.MarkerDrawn == true;
            Step(string.Format("Trade plans: the marker column of chart {0} is {1} pixels wide, its markers drawn: {2}", oChart.ChartID, nWidth, bDrawn), nWidth > 0 && bDrawn);
        }

        /// <summary>The symbol of the Test menu's chart jobs: the one right-clicked last on the map, else the first on the map, else the data feed's first.</summary>
        private static string TestSymbol()
        {
            CWorld oWorld = modUtilityMain.goWorld as CWorld;
            string sSymbol = oWorld?.SelectedSymbol ?? oWorld?.Sectors.SelectMany(s => s.Groups).SelectMany(g => g.Symbols).FirstOrDefault();
            if (sSymbol != null)
                return sSymbol;
            string sFolder = VTProcess100.modMain.goDataServer.DataFolder;
            return System.IO.Directory.Exists(sFolder) ? System.IO.Directory.GetFiles(sFolder, "*.csv").Select(System.IO.Path.GetFileNameWithoutExtension).OrderBy(s => s).FirstOrDefault() : null;
        }

        public void mnuTestDataFeedsClick()
        {
            RunArea("Data Feeds", TestDataFeeds);
        }

        public void mnuTestEditListClick()
        {
            RunArea("Edit List", TestEditList);
        }

        public void mnuTestErrorHandlingControlsSolvedClick()
        {
            new VTControls100.CVTControlsLib().TestErrorHandling(true);
        }

        public void mnuTestErrorHandlingControlsUnsolvedClick()
        {
            new VTControls100.CVTControlsLib().TestErrorHandling(false);
        }

        public void mnuTestErrorHandlingExchangeMgrSolvedClick()
        {
        }

        public void mnuTestErrorHandlingExchangeMgrUnSolvedClick()
        {
        }

        public void mnuTestErrorHandlingGraphsSolvedClick()
        {
            new VTGraphs100.COTGraphsLib().TestErrorHandling(true);
        }

        public void mnuTestErrorHandlingGraphsUnsolvedClick()
        {
            new VTGraphs100.COTGraphsLib().TestErrorHandling(false);
        }

        public void mnuTestErrorHandlingIndicatorSolvedClick()
        {
            new VTPatterns100.CPatternsLib().TestErrorHandling(true);
        }

        public void mnuTestErrorHandlingIndicatorUnsolvedClick()
        {
            new VTPatterns100.CPatternsLib().TestErrorHandling(false);
        }

        public void mnuTestErrorHandlingLoadSaveSolvedClick()
        {
            new VTLoadSave100.CLoadSaveLib().TestErrorHandling(true);
        }

        public void mnuTestErrorHandlingLoadSaveUnsolvedClick()
        {
            new VTLoadSave100.CLoadSaveLib().TestErrorHandling(false);
        }

        public void mnuTestErrorHandlingMeasureSolvedClick()
        {
            new VTMeasure100.CMeasureLib().TestErrorHandling(true);
        }

        public void mnuTestErrorHandlingMeasureUnsolvedClick()
        {
            new VTMeasure100.CMeasureLib().TestErrorHandling(false);
        }

        public void mnuTestErrorHandlingReportingEngineSolvedClick()
        {
            new VTReportingEngine100.CReportingEngineLib().TestErrorHandling(true);
        }

        public void mnuTestErrorHandlingReportingEngineUnsolvedClick()
        {
            new VTReportingEngine100.CReportingEngineLib().TestErrorHandling(false);
        }

        public void mnuTestErrorHandlingSolvedClick()
        {
            Information.Err().Raise(-1, "CMainController.mnuTestErrorHandlingSolvedClick", "Testing error handling");
        }

        public void mnuTestErrorHandlingUnsolvedClick()
        {
            Information.Err().Raise(-2, "CMainController.mnuTestErrorHandlingUnsolvedClick", "Testing error handling");
        }

        public void mnuTestExchangeInfoClick()
        {
            RunArea("Exchange Info", TestExchangeInfo);
        }

        public void mnuTestFileMenusClick()
        {
            RunArea("File Menus", TestFileMenus);
        }

        /// <summary>Full Test: the full run, then each part's error handling (Solved) and the locale set and reset.</summary>
        public void mnuTestFullTestClick()
        {
            RunAreas(FullAreas());
            RunArea("Error Handling", TestErrorHandling);
            RunArea("Locale", TestLocale);
        }

        /// <summary>Locale Reset To English: the program's culture back to US English.</summary>
        public void mnuTestLocaleResetToEnglishClick()
        {
            SetLocale(ENGLISH_LOCALE);
        }

        /// <summary>
        /// Locale Set To International: the program's culture becomes one whose numbers and dates
        /// are written otherwise than in English (a decimal comma, the day before the month).
        /// </summary>
        public void mnuTestLocaleSetToInternationalClick()
        {
            SetLocale(INTERNATIONAL_LOCALE);
        }

        private const string ENGLISH_LOCALE = "en-US";
        private const string INTERNATIONAL_LOCALE = "de-DE";

        /// <summary>The culture of this thread, of the threads started from now on, and of the map drawn again.</summary>
        private static void SetLocale(string sName)
        {
            var oCulture = new System.Globalization.CultureInfo(sName);
            System.Threading.Thread.CurrentThread.CurrentCulture = oCulture;
            System.Threading.Thread.CurrentThread.CurrentUICulture = oCulture;
            System.Globalization.CultureInfo.DefaultThreadCurrentCulture = oCulture;
            System.Globalization.CultureInfo.DefaultThreadCurrentUICulture = oCulture;
            modOTError.Log("Locale: {0} ({1:N2}, {2:d})", oCulture.Name, 1234.5, new System.DateTime(2024, 1, 31));
            modCore.goUserInterface?.Render();
        }

        public void mnuTestProfilesClick()
        {
            RunArea("Profiles", TestProfiles);
        }

        public void mnuTestSizingClick()
        {
            RunArea("Sizing", TestSizing);
        }

        /// <summary>Smoke: one quick area of each kind in turn: the data, the map and the charts.</summary>
        public void mnuTestSmokeClick()
        {
            RunAreas(new[] { Area("Data Feeds", TestDataFeeds), Area("Sizing", TestSizing), Area("Chart Book", TestChartBook) });
        }

        public void mnuTestTBOsClick()
        {
            RunArea("TBOs", TestTBOs);
        }

        // Map popup: playback and lab mode
        private static CPlayback Playback()
        {
            return World().Playback;
        }

        /// <summary>The window with the map's popup menus.</summary>
        private static frmDirectX MapWindow()
        {
            return Application.OpenForms.OfType<frmDirectX>().FirstOrDefault();
        }

        /// <summary>Bookmarks: the playback's bookmarked dates, kept as the dialog leaves them; the map goes to the one chosen.</summary>
        public void mnuPopupPlaybackBookmarksClick()
        {
            using (var oForm = new frmDateBookmarks(Playback().Bookmarks, Playback().CurrentDate ?? System.DateTime.Today))
            {
                if (oForm.ShowDialog() != DialogResult.OK)
                    return;
                Playback().Bookmarks.Clear();
                Playback().Bookmarks.AddRange(oForm.Bookmarks);
                Playback().Save();
                if (oForm.SelectedDate.HasValue)
                    Playback().GoToDate(oForm.SelectedDate.Value);
            }
        }

        /// <summary>
        /// Labmode: begins lab mode at the start date given (frmLabModeBegin), where the map holds its
        /// bar, the program's market date; the data ends at the date given. In lab mode it ends it.
        /// </summary>
        public void mnuPopupPlaybackLabmodeClick()
        {
            CGlobals oGlobals = modUtilityMain.goGlobals;
            if (oGlobals.LabModeBegin)
            {
                oGlobals.LabModeBegin = false;
                Playback().Stop();
                return;
            }
            using (var oForm = new frmLabModeBegin(oGlobals.LabModeStartDate == default(System.DateTime) ? System.DateTime.Today : oGlobals.LabModeStartDate,
                oGlobals.LabModeEndDataDate == default(System.DateTime) ? System.DateTime.Today : oGlobals.LabModeEndDataDate))
            {
                if (oForm.ShowDialog() != DialogResult.OK)
                    return;
                oGlobals.LabModeStartDate = oForm.StartDate;
                oGlobals.LabModeEndDataDate = oForm.EndDataDate;
                oGlobals.LabModeBegin = true;
                Playback().Stop();
                Playback().GoToDate(oForm.StartDate);
            }
        }

        public void mnuPopupPlaybackPauseClick()
        {
            Playback().Pause();
        }

        /// <summary>Play: the map's bar moves on over the data of the map's symbols.</summary>
        public void mnuPopupPlaybackPlayClick()
        {
            if (!Playback().Play())
                MessageBox.Show(modLocalize.TL("The symbols on the map have no bars."), modLocalize.TL("Play"), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>Properties: the time from one bar to the next while the playback plays.</summary>
        public void mnuPopupPlaybackPropertiesClick()
        {
            int nInterval;
            if (int.TryParse(Interaction.InputBox(modLocalize.TL("Milliseconds from one bar to the next:"), modLocalize.TL("Playback Properties"), Playback().Interval.ToString()), out nInterval) && nInterval > 0)
            {
                Playback().Interval = nInterval;
                Playback().Save();
            }
        }

        /// <summary>Stop: the map shows the symbols' last bars again.</summary>
        public void mnuPopupPlaybackStopClick()
        {
            Playback().Stop();
        }

        /// <summary>The playback's items that apply are enabled; Labmode is checked in lab mode.</summary>
        public void mnuPopupPlaybackOpening()
        {
            frmDirectX oMap = MapWindow();
            if (oMap == null)
                return;
            CPlayback.enuPlaybackState nState = Playback().State;
            oMap.mnuPopupPlaybackPlay.Enabled = nState != CPlayback.enuPlaybackState.Playing;
            oMap.mnuPopupPlaybackPause.Enabled = nState == CPlayback.enuPlaybackState.Playing;
            oMap.mnuPopupPlaybackStop.Enabled = nState != CPlayback.enuPlaybackState.Stopped;
            oMap.mnuPopupPlaybackLabmode.Checked = modUtilityMain.goGlobals.LabModeBegin;
        }

        // Map popup: leading-indicator clocks
        private static CClocks Clocks()
        {
            return World().Clocks;
        }

        /// <summary>Add Clocks: a clock of the library folder's kind on the symbol given (at first the one right-clicked last).</summary>
        public void mnuPopupLeadingIndicatorAddClockClick(string sFolderPath)
        {
            using (var oForm = new frmSymbol(modLocalize.TL("Add Clock"), World().SelectedSymbol ?? ""))
                if (oForm.ShowDialog() == DialogResult.OK && oForm.Symbol.Length > 0)
                    Clocks().Add(CClocks.FromFolder(sFolderPath, oForm.Symbol));
        }

        /// <summary>Disable Geometry Server: as the Tools menu's.</summary>
        public void mnuPopupLeadingIndicatorDisableGeometryServerClick()
        {
            SetGeometryServer(false);
        }

        /// <summary>Enable All: every clock is computed and fires.</summary>
        public void mnuPopupLeadingIndicatorEnableAllClick()
        {
            Clocks().Items.ForEach(c => c.Enabled = true);
            Clocks().Changed();
        }

        /// <summary>Enable: the clock right-clicked is computed and fires, or, enabled, no longer.</summary>
        public void mnuPopupLeadingIndicatorEnableClick()
        {
            if (Clocks().Selected == null)
                return;
            Clocks().Selected.Enabled = !Clocks().Selected.Enabled;
            Clocks().Changed();
        }

        /// <summary>Enable Geometry Server: as the Tools menu's.</summary>
        public void mnuPopupLeadingIndicatorEnableGeometryServerClick()
        {
            SetGeometryServer(true);
        }

        /// <summary>New Clock: a clock of the symbol, indicator and periods given (frmAddLeadingIndicator).</summary>
        public void mnuPopupLeadingIndicatorNewClockClick()
        {
            using (var oForm = new frmAddLeadingIndicator(World().SelectedSymbol ?? ""))
            {
                CClock oClock = oForm.ShowDialog() == DialogResult.OK ? oForm.Clock() : null;
                if (oClock != null)
                    Clocks().Add(oClock);
            }
        }

        /// <summary>Properties: the periods and zones of the clock right-clicked (frmEditClockOptions).</summary>
        public void mnuPopupLeadingIndicatorPropertiesClick()
        {
            if (Clocks().Selected == null)
                return;
            using (var oForm = new frmEditClockOptions(Clocks().Selected))
            {
                if (oForm.ShowDialog() != DialogResult.OK)
                    return;
                oForm.SaveSettings();
                Clocks().Changed();
            }
        }

        /// <summary>Remove Clock: the clock right-clicked leaves the map.</summary>
        public void mnuPopupLeadingIndicatorRemoveClockClick()
        {
            if (Clocks().Selected != null)
                Clocks().Remove(Clocks().Selected);
        }

        /// <summary>Silence All: no clock beeps when it fires.</summary>
        public void mnuPopupLeadingIndicatorSilenceAllClick()
        {
            Clocks().Items.ForEach(c => c.Silenced = true);
            Clocks().Changed();
        }

        /// <summary>Silence: the clock right-clicked no longer beeps when it fires, or, silenced, beeps again.</summary>
        public void mnuPopupLeadingIndicatorSilenceClick()
        {
            if (Clocks().Selected == null)
                return;
            Clocks().Selected.Silenced = !Clocks().Selected.Silenced;
            Clocks().Changed();
        }

        // Map popup: transform multiplier
        /// <summary>The item shows the multiplier that the map's colours take now.</summary>
        public void mnuPopupTransformMultiplierOpening()
        {
            frmDirectX oMap = MapWindow();
            if (oMap != null)
                oMap.mnuPopupEditTransformMultiplier.Text = modLocalize.TL("Edit Transform Multiplier (%1)", World().TransformMultiplier.Multiplier);
        }

        /// <summary>Edit Transform Multiplier: the multiplier given (frmTransformMultiplier) colours the map from now on, and is kept.</summary>
        public void mnuPopupEditTransformMultiplierClick()
        {
            CTransformMultiplier oMultiplier = World().TransformMultiplier;
            using (var oForm = new frmTransformMultiplier(oMultiplier.Multiplier))
            {
                if (oForm.ShowDialog() != DialogResult.OK)
                    return;
                oMultiplier.Multiplier = oForm.Multiplier;
                oMultiplier.Save();
                modCore.goUserInterface.Render();
            }
        }

        // Map popup: positions
        /// <summary>Close Position: the trade-plan manager closes the position right-clicked in the grid (its plan with it, once the user confirms).</summary>
        public void mnuPopupPositionsClosePositionClick()
        {
            IPosition oPosition = World().SelectedSymbol == null ? null : CWorld.Position(World().SelectedSymbol);
            if (oPosition == null)
                return;
            string sError = "";
            if (!modUtilityMain.goBrokerManager.TradePlanManager.CloseTradePlan(oPosition.AccountName, oPosition.Symbol, oPosition.Country, oPosition.Exchange, oPosition.SymbolType, true, ref sError))
                MessageBox.Show(sError, modLocalize.TL("Close Position"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            Grid().Refresh();
        }

        /// <summary>Properties: the position right-clicked in the grid (frmPositionOptions).</summary>
        public void mnuPopupPositionsPropertiesClick()
        {
            IPosition oPosition = World().SelectedSymbol == null ? null : CWorld.Position(World().SelectedSymbol);
            if (oPosition == null)
                return;
            using (var oForm = new frmPositionOptions(oPosition))
                oForm.ShowDialog();
        }

        // Map popup: chart book
        private static CWorld World()
        {
            return (CWorld)modUtilityMain.goWorld;
        }

        private static CBook Book()
        {
            return ((CWorld)modUtilityMain.goWorld).Book;
        }

        private static Form MainWindow()
        {
            return ((CWindowInfo)modUtilityMain.goMainWindow).Form;
        }

        /// <summary>Add: a chart of the symbol right-clicked last on the map, on the current page.</summary>
        public void mnuPopupChartBookAddClick()
        {
            string sSymbol = ((CWorld)modUtilityMain.goWorld).SelectedSymbol;
            if (sSymbol != null && Book().AddChart(sSymbol) == null)
                MessageBox.Show(modLocalize.TL("There are no bars for %1.", sSymbol), modLocalize.TL("Chart Book"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        /// <summary>Copy Layout: a new page with the current page's charts at their places.</summary>
        public void mnuPopupChartBookCopyLayoutClick()
        {
            Book().CopyLayout();
        }

        /// <summary>Delete: the current page goes, and its charts close.</summary>
        public void mnuPopupChartBookDeleteClick()
        {
            if (Book().CurrentPage != null)
                Book().DeletePage(Book().CurrentPage);
        }

        public void mnuPopupChartBookNewPageClick()
        {
            Book().NewPage();
        }

        /// <summary>
        /// Print: the current page on the printer; under Mono, which prints through a printer
        /// into a file, into Prints/&lt;page&gt;.ps beside the program.
        /// </summary>
        public void mnuPopupChartBookPrintClick()
        {
            CPage oPage = Book().CurrentPage;
            if (oPage == null)
                return;
            string sFile = System.Type.GetType("Mono.Runtime") == null ? null : System.IO.Path.Combine(modAppUtils.AppPath, "Prints", oPage.Name + ".ps");
            PrintPage(oPage, sFile);
            if (sFile != null)
                MessageBox.Show(modLocalize.TL("The page was printed to %1.", sFile), modLocalize.TL("Print"), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        private static void PrintPage(CPage oPage, string sFile)
        {
            if (sFile != null)
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(sFile));
            Book().Print(oPage, sFile);
        }

        /// <summary>Rename: the current page takes the name given.</summary>
        public void mnuPopupChartBookRenameClick()
        {
            CPage oPage = Book().CurrentPage;
            if (oPage == null)
                return;
            string sName = Interaction.InputBox(modLocalize.TL("The page's new name:"), modLocalize.TL("Rename"), oPage.Name);
            if (sName.Length > 0)
                Book().RenamePage(oPage, sName);
        }

        // Map popup: alerts
        /// <summary>
        /// A new alert through the alert manager's dialog, on the symbol right-clicked on the map, else
        /// on the symbols of the group right-clicked.
        /// </summary>
        public void mnuPopupAddAlertClick(bool bFL)
        {
            var oWorld = (VTCore100.CWorld)VTUtility100.modUtilityMain.goWorld;
            int nAlertID = 0;
            if (!string.IsNullOrEmpty(oWorld.SelectedSymbol))
            {
                INSSymbol oSymbol = null;
                if (VTUtility100.modUtilityMain.goOTUtility.GetSymbolInfo(oWorld.SelectedSymbol, "", ref oSymbol))
                    VTUtility100.modUtilityMain.goAlertManager.AddRegularAlert(oSymbol, 0, false, ref nAlertID);
            }
            else if (oWorld.SelectedGroup != null)
            {
                string[] asSymbols = oWorld.SelectedGroup.Symbols.ToArray();
                string[] asCountries = new string[asSymbols.Length];
                string[] asExchanges = new string[asSymbols.Length];
                enuSymbolType[] anSymbolTypes = new enuSymbolType[asSymbols.Length];
                VTUtility100.modUtilityMain.goAlertManager.AddGroupAlert(oWorld.SelectedGroup.Name, ref asSymbols, ref asCountries, ref asExchanges, ref anSymbolTypes, ref nAlertID);
            }
        }

        private static VTBrokerageEngine100.CAlertManager AlertManager()
        {
            return (VTBrokerageEngine100.CAlertManager)modUtilityMain.goAlertManager;
        }

        /// <summary>The alerts that oWhich picks are deleted, once the user agrees; the list right of the map shows what is left.</summary>
        private static void DeleteAlerts(string sCaption, System.Predicate<VTBrokerageEngine100.CVTAlert> oWhich)
        {
            int nAlerts = AlertManager().Alerts().Count(a => oWhich(a));
            if (nAlerts == 0 || MessageBox.Show(modLocalize.TL("Delete %1 alert(s)?", nAlerts), modLocalize.TL(sCaption), MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
                return;
            AlertManager().RemoveAlerts(oWhich);
            MapWindow()?.ShowAlerts();
        }

        private static bool Fired(VTBrokerageEngine100.CVTAlert oAlert)
        {
            return oAlert.Status == IAlertManager.enuAlertStatus.Alert_Triggered;
        }

        /// <summary>Delete All Acknowledged: the fired alerts the user has acknowledged.</summary>
        public void mnuPopupAlertsDeleteAllAcknowledgedClick()
        {
            DeleteAlerts("Delete All Acknowledged", a => Fired(a) && a.Acknowledged);
        }

        public void mnuPopupAlertsDeleteAllClick()
        {
            DeleteAlerts("Delete All", a => true);
        }

        public void mnuPopupAlertsDeleteAllFiredClick()
        {
            DeleteAlerts("Delete All Fired", Fired);
        }

        /// <summary>Delete All Unacknowledged: the fired alerts the user has not acknowledged yet.</summary>
        public void mnuPopupAlertsDeleteAllUnacknowledgedClick()
        {
            DeleteAlerts("Delete All Unacknowledged", a => Fired(a) && !a.Acknowledged);
        }

        /// <summary>Delete All Watchlist Items: the alerts on the symbols of the watch list (Add To Watch List).</summary>
        public void mnuPopupAlertsDeleteAllWatchlistItemsClick()
        {
            var oList = new MivoLor.CSymbolList(WATCH_LIST) { ListType = MivoLor.enuListType.enuStaticSymbolList };
            MivoLor.TypeSymbol[] atListed = null;
            int nListed = 0;
            if (!oList.GetSymbols(ref atListed, ref nListed, false))
                return;
            var colListed = new System.Collections.Generic.HashSet<string>(atListed.Take(nListed).Select(t => t.sSymbol), System.StringComparer.OrdinalIgnoreCase);
            DeleteAlerts("Delete All Watchlist Items", a => colListed.Contains(a.Symbol));
        }

        /// <summary>Delete: the alert right-clicked in the alerts' list (the alert manager asks first).</summary>
        public void mnuPopupAlertsDeleteClick()
        {
            int? nAlertID = MapWindow()?.SelectedAlertID;
            if (nAlertID == null)
                return;
            AlertManager().RemoveAlert(nAlertID.Value, false);
            MapWindow().ShowAlerts();
        }

        /// <summary>Edit: the alert right-clicked, in the alert manager's dialog.</summary>
        public void mnuPopupAlertsEditClick()
        {
            int? nAlertID = MapWindow()?.SelectedAlertID;
            if (nAlertID == null)
                return;
            var nType = AlertManager().Alert(nAlertID.Value).RTField;
            AlertManager().EditAlert(nAlertID.Value, ref nType, null);
            MapWindow().ShowAlerts();
        }

        // Map popup: data
        /// <summary>Load All Data: the data manager reads the bars of every symbol on the map; the grid shows them.</summary>
        public void mnuPopupLoadAllDataClick()
        {
            foreach (string sSymbol in World().AllSymbols())
                CWorld.SymbolData(sSymbol);
            Grid().Refresh();
        }

        /// <summary>Reload All Data: the bars of every symbol on the map are read from the data feed again.</summary>
        public void mnuPopupReloadAllDataClick()
        {
            foreach (string sSymbol in World().AllSymbols())
                World().ReloadData(sSymbol);
            Grid().Refresh();
        }

        /// <summary>Reload: the bars of the symbol right-clicked are read from the data feed again.</summary>
        public void mnuPopupReloadClick()
        {
            if (World().SelectedSymbol == null)
                return;
            World().ReloadData(World().SelectedSymbol);
            Grid().Refresh();
        }

        // Grid popup: columns. Each item shows its column of the map's grid view, or hides it where
        // it shows; a time frame's column takes the item's caption as its header.
        private static CMapGrid Grid()
        {
            return World().Grid;
        }

        public void mnuPopupColumnsATRClick()
        {
            Grid().ToggleColumn("ATR");
        }

        public void mnuPopupColumnsAboveClick()
        {
            Grid().ToggleColumn("Above");
        }

        public void mnuPopupColumnsAdvClick()
        {
            Grid().ToggleColumn("Adv");
        }

        public void mnuPopupColumnsBTAPRClick()
        {
            Grid().ToggleColumn("BTAPR");
        }

        public void mnuPopupColumnsBTHRClick()
        {
            Grid().ToggleColumn("BTHR");
        }

        public void mnuPopupColumnsBTNLClick()
        {
            Grid().ToggleColumn("BTNL");
        }

        public void mnuPopupColumnsBTNSClick()
        {
            Grid().ToggleColumn("BTNS");
        }

        public void mnuPopupColumnsBTNTClick()
        {
            Grid().ToggleColumn("BTNT");
        }

        public void mnuPopupColumnsBTProfClick()
        {
            Grid().ToggleColumn("BTProf");
        }

        public void mnuPopupColumnsBarsClick()
        {
            Grid().ToggleColumn("Bars");
        }

        public void mnuPopupColumnsBelowClick()
        {
            Grid().ToggleColumn("Below");
        }

        public void mnuPopupColumnsBodyClick()
        {
            Grid().ToggleColumn("Body");
        }

        public void mnuPopupColumnsCloseClick()
        {
            Grid().ToggleColumn("Close");
        }

        public void mnuPopupColumnsCompClick()
        {
            Grid().ToggleColumn("LeadingComp");
        }

        public void mnuPopupColumnsExchangeClick()
        {
            Grid().ToggleColumn("Exchange");
        }

        public void mnuPopupColumnsFTAPRClick()
        {
            Grid().ToggleColumn("FTAPR");
        }

        public void mnuPopupColumnsFTHRClick()
        {
            Grid().ToggleColumn("FTHR");
        }

        public void mnuPopupColumnsFTNLClick()
        {
            Grid().ToggleColumn("FTNL");
        }

        public void mnuPopupColumnsFTNSClick()
        {
            Grid().ToggleColumn("FTNS");
        }

        public void mnuPopupColumnsFTNTClick()
        {
            Grid().ToggleColumn("FTNT");
        }

        public void mnuPopupColumnsFTProfClick()
        {
            Grid().ToggleColumn("FTProf");
        }

        public void mnuPopupColumnsHighClick()
        {
            Grid().ToggleColumn("High");
        }

        public void mnuPopupColumnsIndicatorClick()
        {
            Grid().ToggleColumn("Indicator");
        }

        public void mnuPopupColumnsLTime1Click(string sCaption)
        {
            Grid().ToggleColumn("LTime1", sCaption);
        }

        public void mnuPopupColumnsLTime2Click(string sCaption)
        {
            Grid().ToggleColumn("LTime2", sCaption);
        }

        public void mnuPopupColumnsLTime3Click(string sCaption)
        {
            Grid().ToggleColumn("LTime3", sCaption);
        }

        public void mnuPopupColumnsLTime4Click(string sCaption)
        {
            Grid().ToggleColumn("LTime4", sCaption);
        }

        public void mnuPopupColumnsLTime5Click(string sCaption)
        {
            Grid().ToggleColumn("LTime5", sCaption);
        }

        public void mnuPopupColumnsLTime6Click(string sCaption)
        {
            Grid().ToggleColumn("LTime6", sCaption);
        }

        public void mnuPopupColumnsLTime7Click(string sCaption)
        {
            Grid().ToggleColumn("LTime7", sCaption);
        }

        public void mnuPopupColumnsLastPriceClick()
        {
            Grid().ToggleColumn("LastPrice");
        }

        public void mnuPopupColumnsLowClick()
        {
            Grid().ToggleColumn("Low");
        }

        public void mnuPopupColumnsNameClick()
        {
            Grid().ToggleColumn("Name");
        }

        public void mnuPopupColumnsOpenClick()
        {
            Grid().ToggleColumn("Open");
        }

        public void mnuPopupColumnsPatternClick()
        {
            Grid().ToggleColumn("Pattern");
        }

        public void mnuPopupColumnsPatternNameClick()
        {
            Grid().ToggleColumn("PatternName");
        }

        public void mnuPopupColumnsPositionClick()
        {
            Grid().ToggleColumn("Position");
        }

        /// <summary>Remove: the column whose header was right-clicked is hidden.</summary>
        public void mnuPopupColumnsRemoveClick()
        {
            if (Grid().RightClickedColumn != null)
                Grid().HideColumn(Grid().RightClickedColumn);
        }

        public void mnuPopupColumnsRoofClick()
        {
            Grid().ToggleColumn("Roof");
        }

        public void mnuPopupColumnsSTime1Click(string sCaption)
        {
            Grid().ToggleColumn("STime1", sCaption);
        }

        public void mnuPopupColumnsSTime2Click(string sCaption)
        {
            Grid().ToggleColumn("STime2", sCaption);
        }

        public void mnuPopupColumnsSTime3Click(string sCaption)
        {
            Grid().ToggleColumn("STime3", sCaption);
        }

        public void mnuPopupColumnsSTime4Click(string sCaption)
        {
            Grid().ToggleColumn("STime4", sCaption);
        }

        public void mnuPopupColumnsSTime5Click(string sCaption)
        {
            Grid().ToggleColumn("STime5", sCaption);
        }

        public void mnuPopupColumnsSTime6Click(string sCaption)
        {
            Grid().ToggleColumn("STime6", sCaption);
        }

        public void mnuPopupColumnsSTime7Click(string sCaption)
        {
            Grid().ToggleColumn("STime7", sCaption);
        }

        public void mnuPopupColumnsSetupClick()
        {
            Grid().ToggleColumn("Setup");
        }

        public void mnuPopupColumnsStrategyNameClick()
        {
            Grid().ToggleColumn("StrategyName");
        }

        public void mnuPopupColumnsVolumeClick()
        {
            Grid().ToggleColumn("Volume");
        }

        // Map popup: sectors, groups and symbols
        /// <summary>
        /// Add Correlated Group: in the sector right-clicked, a group of the symbol given (at first the
        /// one right-clicked) and the data feed's symbols whose closes correlate best with its closes.
        /// </summary>
        public void mnuPopupAddCorrelatedGroupClick()
        {
            CSector oSector = World().SelectedSector;
            if (oSector == null)
                return;
            using (var oForm = new MivoLor.frmAddCorrelatedGroup(World().SelectedSymbol ?? ""))
            {
                if (oForm.ShowDialog() != DialogResult.OK || oForm.Symbol.Length == 0)
                    return;
                var asSymbols = CWorld.CorrelatedSymbols(oForm.Symbol, oForm.Count, oForm.Bars);
                if (asSymbols == null)
                    MessageBox.Show(modLocalize.TL("There are no bars for %1.", oForm.Symbol), modLocalize.TL("Add Correlated Group"), MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                else
                    World().AddGroup(oSector, modLocalize.TL("%1 Correlated", oForm.Symbol), asSymbols);
            }
        }

        /// <summary>Add Group: a group of the name and symbols given (Add Group dialog) in the sector right-clicked.</summary>
        public void mnuPopupAddGroupClick()
        {
            CSector oSector = World().SelectedSector;
            if (oSector == null)
                return;
            using (var oForm = new frmAddGroup())
                if (oForm.ShowDialog() == DialogResult.OK)
                    World().AddGroup(oSector, oForm.GroupName, oForm.Symbols);
        }

        /// <summary>Add Market Scans Group: in the sector right-clicked, a group of the members of the market scan chosen.</summary>
        public void mnuPopupAddMarketScanGroupClick()
        {
            CSector oSector = World().SelectedSector;
            if (oSector == null)
                return;
            string[] asNames = null, asIds = null;
            if (modUtilityMain.goMarketScans.GetLists(ref asNames, ref asIds) == 0)
            {
                MessageBox.Show(modLocalize.TL("There are no market scans."), modLocalize.TL("Add Market Scans Group"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            using (var oForm = new MivoLor.frmAddMarketScansGroup(asNames, asIds))
            {
                if (oForm.ShowDialog() != DialogResult.OK || oForm.ListId == null)
                    return;
                tSymbol[] atSymbols = null;
                modUtilityMain.goMarketScans.GetListSymbols(oForm.ListId, ref atSymbols);
                World().AddGroup(oSector, oForm.ListName, atSymbols.Select(t => t.sSymbol));
            }
        }

        /// <summary>The symbol list that the map's group popup adds to (MivoLor's static list of that name).</summary>
        private const string WATCH_LIST = "Watch List";

        /// <summary>Add To Watch List: the symbol right-clicked (on the group, its symbols) joins the watch list, under the group's name.</summary>
        public void mnuPopupAddToWatchListClick()
        {
            CGroup oGroup = World().SelectedGroup;
            if (oGroup == null)
                return;
            var oList = new MivoLor.CSymbolList(WATCH_LIST) { ListType = MivoLor.enuListType.enuStaticSymbolList };
            MivoLor.TypeSymbol[] atListed = null;
            int nListed = 0;
            if (!oList.GetSymbols(ref atListed, ref nListed, false))
                nListed = 0;
            var colSymbols = atListed == null ? new System.Collections.Generic.List<tSymbol>() : atListed.Take(nListed)
                .Select(t => new tSymbol { sSymbol = t.sSymbol, sCountry = t.sCountry, sExchange = t.sExchange, nSymbolType = t.nType, sSubGroup = t.sSubGroup }).ToList();
            foreach (string sSymbol in World().SelectedSymbol != null ? new[] { World().SelectedSymbol } : oGroup.Symbols.ToArray())
                if (!colSymbols.Any(t => string.Equals(t.sSymbol, sSymbol, System.StringComparison.OrdinalIgnoreCase)))
                    colSymbols.Add(new tSymbol { sSymbol = sSymbol, sCountry = "US", sExchange = "", nSymbolType = enuSymbolType.enuSymbolTypeStock, sSubGroup = oGroup.Name });
            tSymbol[] atSymbols = colSymbols.ToArray();
            oList.UpdateSymbols(ref atSymbols, atSymbols.Length);
        }

        /// <summary>
        /// Add Option Group: in the sector right-clicked, a group of the option contracts (calls,
        /// then puts) of the symbol given, from the option data (brought up to date first).
        /// </summary>
        public void mnuPopupAddoptionGroupClick()
        {
            CSector oSector = World().SelectedSector;
            if (oSector == null)
                return;
            using (var oForm = new frmSymbol(modLocalize.TL("Add Option Group"), World().SelectedSymbol ?? ""))
            {
                if (oForm.ShowDialog() != DialogResult.OK || oForm.Symbol.Length == 0)
                    return;
                IOptionsDataManager oOptions = modUtilityMain.goOptionsDataManager;
                oOptions.UpdateOptionable(oForm.Symbol, "US", "", enuSymbolType.enuSymbolTypeStock, true, false, false);
                IOptionable oOptionable = oOptions.LoadOptionable(oForm.Symbol, "US", "", enuSymbolType.enuSymbolTypeStock);
                var asContracts = oOptionable[true].Concat(oOptionable[false]).Select(c => c.Contract.Symbol).ToList();
                if (asContracts.Count == 0)
                    MessageBox.Show(modLocalize.TL("There is no option chain for %1.", oForm.Symbol), modLocalize.TL("Add Option Group"), MessageBoxButtons.OK, MessageBoxIcon.Information);
                else
                    World().AddGroup(oSector, modLocalize.TL("%1 Options", oForm.Symbol), asContracts);
            }
        }

        /// <summary>Close Basket: the trade-plan manager closes the positions of the basket traded as the group right-clicked.</summary>
        public void mnuPopupCloseBasketPositionsClick()
        {
            CGroup oGroup = World().SelectedGroup;
            IBrokerManager oBroker = modUtilityMain.goBrokerManager;
            if (oGroup != null)
                oBroker.TradePlanManager.CloseBasket(false, oGroup.Name, oBroker.DefaultBroker.DefaultAccount.AccountName);
        }

        /// <summary>Delete Sector: the sector right-clicked goes, with its groups.</summary>
        public void mnuPopupDeleteSectorClick()
        {
            if (World().SelectedSector != null)
                World().DeleteSector(World().SelectedSector);
        }

        /// <summary>Find Symbol: the symbol given is selected on the map where a group holds it.</summary>
        public void mnuPopupFindSymbolClick()
        {
            using (var oForm = new frmSymbol(modLocalize.TL("Find Symbol")))
            {
                if (oForm.ShowDialog() != DialogResult.OK || oForm.Symbol.Length == 0)
                    return;
                if (!World().FindSymbol(oForm.Symbol))
                    MessageBox.Show(modLocalize.TL("%1 is not on the map.", oForm.Symbol), modLocalize.TL("Find Symbol"), MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>Rename Group: the group right-clicked takes the name given; an empty name changes nothing.</summary>
        public void mnuPopupRenameGroupClick()
        {
            CGroup oGroup = World().SelectedGroup;
            if (oGroup != null)
                World().RenameGroup(oGroup, Interaction.InputBox(modLocalize.TL("The group's new name:"), modLocalize.TL("Rename Group"), oGroup.Name));
        }

        /// <summary>Rename Sector: the sector right-clicked takes the name given; an empty name changes nothing.</summary>
        public void mnuPopupRenameSectorClick()
        {
            CSector oSector = World().SelectedSector;
            if (oSector != null)
                World().RenameSector(oSector, Interaction.InputBox(modLocalize.TL("The sector's new name:"), modLocalize.TL("Rename Sector"), oSector.Name));
        }

        /// <summary>Show Data Source: where the data of the symbol right-clicked comes from, and the bars it holds.</summary>
        public void mnuPopupShowDataSourceClick()
        {
            string sSymbol = World().SelectedSymbol;
            if (sSymbol == null)
                return;
            MessageBox.Show(DataSource(sSymbol), modLocalize.TL("Show Data Source"), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>The data feed's folder that the symbol's bars come from, their number and dates.</summary>
        internal static string DataSource(string sSymbol)
        {
            string sFolder = VTProcess100.modMain.goDataServer.DataFolder;
            CNSDPBase oDP = CWorld.SymbolData(sSymbol);
            if (oDP == null || oDP.NumRec == 0)
                return modLocalize.TL("The data feed (%1) has no bars for %2.", sFolder, sSymbol);
            return modLocalize.TL("%1: %2 bars from %3 to %4 in the data feed's folder %5.", sSymbol, oDP.NumRec, oDP.get_Date(0).ToString("d"), oDP.get_Date(oDP.NumRec - 1).ToString("d"), sFolder);
        }

        /// <summary>Trade Basket: the trade-plan manager's basket window on the symbols of the group right-clicked.</summary>
        public void mnuPopupTradeBasketClick()
        {
            CGroup oGroup = World().SelectedGroup;
            if (oGroup == null || oGroup.Symbols.Count == 0)
                return;
            string[] asSymbols = oGroup.Symbols.ToArray();
            string[] asCountries = asSymbols.Select(s => "US").ToArray();
            string[] asExchanges = asSymbols.Select(s => "").ToArray();
            enuSymbolType[] anSymbolTypes = asSymbols.Select(s => enuSymbolType.enuSymbolTypeStock).ToArray();
            string[] asNames = (string[])asSymbols.Clone();
            modUtilityMain.goBrokerManager.TradePlanManager.DisplayBasketUI(oGroup.Name, ref asSymbols, ref asCountries, ref asExchanges, ref anSymbolTypes, ref asNames);
        }

        /// <summary>Trade Throttle: the trade-plan manager's throttle window, which trades the signals of the map's symbols.</summary>
        public void mnuPopupTradeThrottleClick()
        {
            modUtilityMain.goBrokerManager.TradePlanManager.ShowTradeThrottle();
        }

        /// <summary>View Option Chain: the trade-plan manager's option chain of the symbol right-clicked, from its option data.</summary>
        public void mnuPopupViewOptionChainClick()
        {
            string sSymbol = World().SelectedSymbol;
            COTDPBase oDP = sSymbol == null ? null : CWorld.SymbolData(sSymbol) as COTDPBase;
            if (oDP == null)
                return;
            if (oDP.OptionData == null)
                oDP.OptionData = modUtilityMain.goOptionsDataManager.LoadOptionable(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType);
            IWindowInfo oWindow = null;
            modUtilityMain.goBrokerManager.TradePlanManager.ShowOptionChain(oDP, false, World().SelectedGroup?.Name, sSymbol, ref oWindow);
            if (oWindow == null)
                MessageBox.Show(modLocalize.TL("There is no option chain for %1.", sSymbol), modLocalize.TL("View Option Chain"), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>Remove Group Or Symbol: the symbol right-clicked leaves its group; right-clicked on the group, the group goes.</summary>
        public void mnuRemoveGroupOrSymbolClick()
        {
            CWorld oWorld = World();
            if (oWorld.SelectedGroup == null)
                return;
            if (oWorld.SelectedSymbol != null)
                oWorld.RemoveSymbol(oWorld.SelectedGroup, oWorld.SelectedSymbol);
            else
                oWorld.RemoveGroup(oWorld.SelectedGroup);
        }
    }
}
