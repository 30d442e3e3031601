using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DravoNo;
using VTCore100;
using VTUtility100;

namespace RalvaTro
{
    /// <summary>
    /// The Test menu's diagnostic runs: each area runs its jobs once through the controller on the
    /// program's state, and the program's log gets each step with whether it held. An area that
    /// changes the map or the settings puts them back as they were at its end.
    /// </summary>
    public partial class CMainController
    {
        private string msArea;
        private int mnSteps;
        private int mnFailed;

        /// <summary>The items of the web settings that the Help menu opens.</summary>
        private static readonly string[] masWebItems = { "Tutorials", "Contents", "IndicatorsSystems", "VelmeVikHome", "TechnicalSupport", "Forum", "NirvanaClub" };

        private static KeyValuePair<string, Action> Area(string sName, Action delRun)
        {
            return new KeyValuePair<string, Action>(sName, delRun);
        }

        /// <summary>The areas that leave no window open and write no file.</summary>
        private KeyValuePair<string, Action>[] ShortAreas()
        {
            return new[] { Area("Alerts", TestAlerts), Area("Data Feeds", TestDataFeeds), Area("Sizing", TestSizing), Area("TBOs", TestTBOs), Area("Profiles", TestProfiles), Area("Exchange Info", TestExchangeInfo) };
        }

        /// <summary>Every area: the short ones, then the lists, the chart book, the charts and the file menus.</summary>
        private KeyValuePair<string, Action>[] FullAreas()
        {
            return ShortAreas().Concat(new[] { Area("Edit List", TestEditList), Area("Chart Book", TestChartBook), Area("Charting", TestCharting), Area("File Menus", TestFileMenus) }).ToArray();
        }

        private void RunAreas(IEnumerable<KeyValuePair<string, Action>> colAreas)
        {
            foreach (KeyValuePair<string, Action> oArea in colAreas)
                RunArea(oArea.Key, oArea.Value);
        }

        /// <summary>Runs an area once between its begin and end lines; an error that escapes it is its last step, failed.</summary>
        private void RunArea(string sArea, Action delRun)
        {
            msArea = sArea;
            mnSteps = 0;
            mnFailed = 0;
            modOTError.Log("Test {0}: begin", sArea);
            try
            {
                delRun();
            }
            catch (Exception ex)
            {
                Step("stopped by " + ex.GetType().Name + ": " + ex.Message, false);
            }
            modOTError.Log("Test {0}: end, {1} steps, {2} failed", sArea, mnSteps, mnFailed);
        }

        /// <summary>Logs a step of the area and whether it held; gives bHeld.</summary>
        private bool Step(string sStep, bool bHeld)
        {
            mnSteps++;
            if (!bHeld)
                mnFailed++;
            modOTError.Log("Test {0}: {1}: {2}", msArea, sStep, bHeld ? "held" : "FAILED");
            return bHeld;
        }

        /// <summary>The symbols on the map; where it has none, the symbol of the Test menu's chart jobs.</summary>
        private static List<string> MapSymbols()
        {
            List<string> colSymbols = World().AllSymbols();
            if (colSymbols.Count == 0 && TestSymbol() != null)
                colSymbols.Add(TestSymbol());
            return colSymbols;
        }

        private static bool HasBars(string sSymbol)
        {
            CNSDPBase oDP = CWorld.SymbolData(sSymbol);
            return oDP != null && oDP.NumRec > 0;
        }

        private static Dictionary<CGroup, Point?> SaveLocations()
        {
            return World().Sectors.SelectMany(s => s.Groups).ToDictionary(g => g, g => g.Location);
        }

        private static void PutBackLocations(Dictionary<CGroup, Point?> colLocations)
        {
            foreach (KeyValuePair<CGroup, Point?> oGroup in colLocations)
                oGroup.Key.Location = oGroup.Value;
            World().UpdateWorld(true);
            World().Save();
        }

        /// <summary>Where the group's plate is in its sector.</summary>
        private static Point PlaceInSector(CGroup oGroup)
        {
            CSector oSector = World().Sectors.First(s => s.Groups.Contains(oGroup));
            return new Point(oGroup.Bounds.X - oSector.Bounds.X, oGroup.Bounds.Y - oSector.Bounds.Y);
        }

        /// <summary>
        /// Alerts: the alert manager keeps a trendline alert added on the last two bars of the test
        /// symbol, and deletes it again (not where the symbol has a trendline alert already).
        /// </summary>
        private void TestAlerts()
        {
            var oAlerts = modUtilityMain.goAlertManager as VTBrokerageEngine100.CAlertManager;
            if (!Step("the program's alert manager", oAlerts != null))
                return;
            string sSymbol = TestSymbol();
            CNSDPBase oDP = sSymbol == null ? null : CWorld.SymbolData(sSymbol);
            if (!Step("the bars of " + (sSymbol ?? "a symbol"), oDP != null && oDP.NumRec > 1))
                return;
            if (oAlerts.Alerts().Any(a => a.Trendline && a.Symbol == oDP.Symbol))
            {
                modOTError.Log("Test {0}: skipped: {1} has a trendline alert of the user's, which a new one would move", msArea, sSymbol);
                return;
            }
            int nFirst = oDP.NumRec - 2, nLast = oDP.NumRec - 1;
            short nBand = 0;
            bool bAbove = true;
            int nAlertID = oAlerts.AddTrendlineAlertEx(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, oDP.Periodicity, oDP.Compression, DateTime.Now,
                oDP.get_Date(nFirst), oDP.get_Close(nFirst), oDP.get_Date(nLast), oDP.get_Close(nLast), 0, ref nBand, ref bAbove);
            VTBrokerageEngine100.CVTAlert oAlert = oAlerts.Alert(nAlertID);
            Step(string.Format("a trendline alert on {0} from {1:d} at {2} to {3:d} at {4} kept as alert {5}", sSymbol, oDP.get_Date(nFirst), oDP.get_Close(nFirst), oDP.get_Date(nLast), oDP.get_Close(nLast), nAlertID),
                oAlert != null && oAlert.Trendline && oAlert.Symbol == oDP.Symbol);
            oAlerts.RemoveAlerts(a => a.AlertID == nAlertID);
            Step("the alert deleted", oAlerts.Alert(nAlertID) == null);
        }

        /// <summary>
        /// Data Feeds: Tools &gt; Initialize Datafeed connects the feed, Load All Data and Reload All
        /// Data give every symbol of the map its bars, Disconnect disconnects; the Tools items follow
        /// the feed. A feed connected before is connected again.
        /// </summary>
        private void TestDataFeeds()
        {
            VTProcess100.CDataServer oServer = VTProcess100.modMain.goDataServer;
            bool bWasConnected = oServer.Connected;
            if (!Step("the data folder " + oServer.DataFolder + " exists", Directory.Exists(oServer.DataFolder)))
                return;
            mnuToolsInitializeDatafeedClick();
            Step("Initialize Datafeed: the feed is connected, Initialize Datafeed disabled and Disconnect enabled", oServer.Connected && ItemsFollowFeed(true));
            List<string> colSymbols = MapSymbols();
            mnuPopupLoadAllDataClick();
            int nWithBars = colSymbols.Count(HasBars);
            Step(string.Format("Load All Data: {0} of the {1} symbols have bars", nWithBars, colSymbols.Count), colSymbols.Count > 0 && nWithBars == colSymbols.Count);
            mnuPopupReloadAllDataClick();
            nWithBars = colSymbols.Count(HasBars);
            Step(string.Format("Reload All Data: {0} of the {1} symbols have bars", nWithBars, colSymbols.Count), colSymbols.Count > 0 && nWithBars == colSymbols.Count);
            mnuToolsDisconnectClick();
            Step("Disconnect: the feed is disconnected, Initialize Datafeed enabled and Disconnect disabled", !oServer.Connected && ItemsFollowFeed(false));
            if (bWasConnected)
                mnuToolsInitializeDatafeedClick();
        }

        private static bool ItemsFollowFeed(bool bConnected)
        {
            return Application.OpenForms.OfType<mdiMain>().All(o => o.mnuToolsInitializeDatafeed.Enabled == !bConnected && o.mnuToolsDisconnect.Enabled == bConnected);
        }

        /// <summary>
        /// Sizing: the sizes that the program works out: the map's (one full redraw timed, Check
        /// Speed; the first group moved by hand in its sector, and every group back in the automatic
        /// layout, Reset Groups Location; the groups' places are put back), and a trade's (the
        /// quantity that a trade plan gives a trade in the test symbol, from the default account and
        /// the profile's allocation).
        /// </summary>
        private void TestSizing()
        {
            TestMapSizing();
            TestTradeSizing();
        }

        private void TestMapSizing()
        {
            Control oMap = MainWindow().Controls.OfType<MdiClient>().First();
            int nDrawn = 0;
            PaintEventHandler delDrawn = (s, e) => nDrawn++;
            oMap.Paint += delDrawn;
            double fMilliseconds = TimeRedraw();
            oMap.Paint -= delDrawn;
            Step(string.Format("Check Speed: the map drawn in {0:0.0} ms", fMilliseconds), nDrawn > 0);
            CGroup oGroup = World().Sectors.SelectMany(s => s.Groups).FirstOrDefault();
            if (!Step("a group on the map to move", oGroup != null))
                return;
            Dictionary<CGroup, Point?> colLocations = SaveLocations();
            Point oBefore = PlaceInSector(oGroup);
            World().MoveGroup(oGroup, new Point(oGroup.Bounds.X + 30, oGroup.Bounds.Y + 20));
            Point oMoved = PlaceInSector(oGroup);
            Step(string.Format("the group {0} moved by hand from {1} to {2} in its sector", oGroup.Name, oBefore, oMoved), oMoved == new Point(oBefore.X + 30, oBefore.Y + 20));
            mnuEditResetGroupsLocationClick();
            Step(string.Format("Reset Groups Location: every group in the automatic layout, {0} at {1}", oGroup.Name, PlaceInSector(oGroup)),
                colLocations.Keys.All(g => !g.Location.HasValue) && (colLocations[oGroup].HasValue || PlaceInSector(oGroup) == oBefore));
            PutBackLocations(colLocations);
        }

        private void TestTradeSizing()
        {
            IBrokerClient oBroker = modUtilityMain.goBrokerManager?.DefaultBroker;
            if (!Step("the broker manager's default broker and account", oBroker?.DefaultAccount != null))
                return;
            string sSymbol = TestSymbol();
            CNSDPBase oDP = sSymbol == null ? null : CWorld.SymbolData(sSymbol);
            INSSymbol oSymbol = null;
            if (!Step("the bars of " + (sSymbol ?? "a symbol"), oDP != null && oDP.NumRec > 0 && modUtilityMain.goOTUtility.GetSymbolInfo(sSymbol, "", ref oSymbol)))
                return;
            int nLast = oDP.NumRec - 1;
            string sProfile = modUtilityMain.goOTUtility.ProfileName;
            var oSize = new VTTradePlanEngine100.CTradeSize(oSymbol, oDP.get_Date(nLast), oDP.get_Close(nLast), 0, oBroker.OrderSupport(), sProfile, false);
            oSize.UpdateAccount(oBroker.DefaultAccount.AccountName);
            var oIni = new CIni(EvveRen.CDBUtils.ProfileDBPath(sProfile), EvveRen.CDBUtils.INITableName());
            VTTradePlanEngine100.CTradeSize.TypeTradeSizeParameters tParams = oSize.LoadParameters(oIni, "AllocationControl", oDP);
            oIni.Dispose();
            double dQuantity = oSize.VTGetMethodQuantity(oDP, tParams, true);
            Step(string.Format("a trade in {0} at {1} sized by {2} on {3}'s equity of {4:N2}: {5} shares", sSymbol, oDP.get_Close(nLast), tParams.sVTSelectedMethod, oBroker.DefaultAccount.AccountName, oSize.Equity, dQuantity), dQuantity > 0);
        }

        /// <summary>TBOs: the bars' time offsets of the test symbol rise with their dates.</summary>
        private void TestTBOs()
        {
            string sSymbol = TestSymbol();
            CNSDPBase oDP = sSymbol == null ? null : CWorld.SymbolData(sSymbol);
            if (!Step("the bars of " + (sSymbol ?? "a symbol"), oDP != null && oDP.NumRec > 0))
                return;
            int nOutOfOrder = Enumerable.Range(1, oDP.NumRec - 1).Count(i => !(oDP.get_TBO(i) > oDP.get_TBO(i - 1)));
            Step(string.Format("the time offsets of the {0} bars of {1} rise with their dates, from {2} to {3}", oDP.NumRec, sSymbol, oDP.get_TBO(0), oDP.get_TBO(oDP.NumRec - 1)), nOutOfOrder == 0);
        }

        /// <summary>The settings as they are kept, read anew.</summary>
        private static CUserInterface KeptSettings()
        {
            var oKept = new CUserInterface();
            oKept.LoadUserPreferences();
            return oKept;
        }

        /// <summary>
        /// Profiles: the program's settings: the profile's settings file; Playback Feature and
        /// Patterns Feature kept as they are switched, Reset keeping the default view; the geometry
        /// server flag and the Tools items that follow it; the registration read. The settings and
        /// the flag are put back.
        /// </summary>
        private void TestProfiles()
        {
            string sSettings = frmImportSettings.SettingsFile(modAppUtils.AppPath);
            Step("the profile " + modUtilityMain.goOTUtility?.ProfileName + ": its settings file " + sSettings + " exists", File.Exists(sSettings));
            bool bPlayback = UserInterface().PlaybackFeature, bPatterns = UserInterface().PatternsFeature, bList2 = UserInterface().FocusList2Visible;
            mnuViewPlaybackFeatureClick();
            Step("Playback Feature: kept as " + !bPlayback, KeptSettings().PlaybackFeature == !bPlayback);
            mnuViewPatternsFeatureClick();
            Step("Patterns Feature: kept as " + !bPatterns, KeptSettings().PatternsFeature == !bPatterns);
            mnuViewResetClick();
            CUserInterface oKept = KeptSettings(), oDefaults = new CUserInterface();
            Step("Reset: the view kept as it is by default", oKept.PlaybackFeature == oDefaults.PlaybackFeature && oKept.PatternsFeature == oDefaults.PatternsFeature && oKept.FocusList2Visible == oDefaults.FocusList2Visible);
            UserInterface().PlaybackFeature = bPlayback;
            UserInterface().PatternsFeature = bPatterns;
            UserInterface().FocusList2Visible = bList2;
            ViewChanged();

            bool bGeometryServer = modUtilityMain.goGlobals.GeometryServer;
            mnuToolsEnableGeometryServerClick();
            mnuToolsClick();
            Step("Enable Geometry Server: the flag is set, Enable disabled and Disable enabled", modUtilityMain.goGlobals.GeometryServer && ItemsFollowGeometryServer(true));
            mnuToolsDisableGeometryServerClick();
            mnuToolsClick();
            Step("Disable Geometry Server: the flag is cleared, Enable enabled and Disable disabled", !modUtilityMain.goGlobals.GeometryServer && ItemsFollowGeometryServer(false));
            SetGeometryServer(bGeometryServer);

            CIni oIni = modUtilityMain.goGlobals.goIni;
            string sUserID = oIni?.LoadData("Registration", "UserID", string.Empty);
            Step("Registration: the settings " + (string.IsNullOrEmpty(sUserID) ? "hold no user ID" : "hold the user ID " + sUserID), oIni != null);
        }

        private static bool ItemsFollowGeometryServer(bool bEnabled)
        {
            return Application.OpenForms.OfType<mdiMain>().All(o => o.mnuToolsEnableGeometryServer.Enabled == !bEnabled && o.mnuToolsDisableGeometryServer.Enabled == bEnabled);
        }

        /// <summary>Exchange Info: each symbol of the map as the data manager knows it: its exchange, its country and its bars.</summary>
        private void TestExchangeInfo()
        {
            List<string> colSymbols = MapSymbols();
            if (!Step(colSymbols.Count + " symbols on the map", colSymbols.Count > 0))
                return;
            foreach (string sSymbol in colSymbols)
            {
                CNSDPBase oDP = CWorld.SymbolData(sSymbol);
                Step(oDP == null ? DataSource(sSymbol) : string.Format("{0}: exchange {1}, country {2}; {3}", sSymbol, oDP.Exchange, oDP.Country, DataSource(sSymbol)), oDP != null && oDP.NumRec > 0);
            }
        }

        /// <summary>
        /// Edit List: the focus lists (View &gt; List and List 2) open with the symbols that the
        /// analysis finds long and short, the second one visible while it is open; a group added to
        /// the map's first sector, renamed and removed. A list that was not open is closed again and
        /// the second list's setting put back.
        /// </summary>
        private void TestEditList()
        {
            tSymbol[] atLong = null, atShort = null;
            enuSignals[] anLongSignals = null, anShortSignals = null;
            enuPatternDirection[] anLongPatterns = null, anShortPatterns = null;
            bool bOnlyPattern = false;
            modUtilityMain.goOTUtility.GetCurrentSignalsAndPatterns(ref atLong, ref anLongSignals, ref anLongPatterns, ref atShort, ref anShortSignals, ref anShortPatterns, ref bOnlyPattern);
            bool bList2 = UserInterface().FocusList2Visible;
            frmSymbolList[] aoOpen = Application.OpenForms.OfType<frmSymbolList>().ToArray();

            mnuViewListClick();
            frmSymbolList oList = Application.OpenForms.OfType<frmSymbolList>().FirstOrDefault(f => !f.IsSecondList);
            Step(string.Format("List: the main list shows the {0} symbols with a long signal or pattern", atLong.Length), oList != null && ListHolds(oList, atLong, UserInterface().FocusListGroupsOnly));
            if (oList != null && !aoOpen.Contains(oList))
                oList.Close();
            mnuViewList2Click();
            oList = Application.OpenForms.OfType<frmSymbolList>().FirstOrDefault(f => f.IsSecondList);
            Step(string.Format("List 2: the second list shows the {0} symbols with a short signal or pattern, and is visible", atShort.Length), oList != null && ListHolds(oList, atShort, UserInterface().FocusList2GroupsOnly) && UserInterface().FocusList2Visible);
            if (oList != null && !aoOpen.Contains(oList))
            {
                oList.Close();
                Step("List 2 closed: the second list is not visible", !UserInterface().FocusList2Visible);
                UserInterface().FocusList2Visible = bList2;
                UserInterface().SaveUserPreferences();
            }

            CSector oSector = World().Sectors.FirstOrDefault();
            if (!Step("a sector on the map", oSector != null))
                return;
            string sSymbol = TestSymbol();
            CGroup oGroup = World().AddGroup(oSector, modLocalize.TL("Test Group"), sSymbol == null ? new string[0] : new[] { sSymbol });
            Step(string.Format("a group added to {0} with {1}", oSector.Name, sSymbol), oGroup != null && oSector.Groups.Contains(oGroup));
            if (oGroup == null)
                return;
            World().RenameGroup(oGroup, modLocalize.TL("Test Group Renamed"));
            Step("the group renamed " + oGroup.Name, oGroup.Name == modLocalize.TL("Test Group Renamed"));
            World().RemoveGroup(oGroup);
            Step("the group removed", !oSector.Groups.Contains(oGroup));
        }

        /// <summary>True when the list shows a row for each symbol (for each group of the map holding one, in groups mode).</summary>
        private static bool ListHolds(frmSymbolList oList, tSymbol[] atSymbols, bool bGroupsOnly)
        {
            List<string[]> colRows = oList.Rows();
            if (bGroupsOnly)
                return (colRows.Count == 0) == (atSymbols.Length == 0);
            return colRows.Count == atSymbols.Length && atSymbols.All(t => colRows.Any(r => r[0] == t.sSymbol));
        }

        /// <summary>
        /// File Menus: the groups location backed up to a file, a group moved, the places restored
        /// from the file; Import Prior Settings from a copy of this install's settings, the map read
        /// again the same; the web settings that the Help menu reads. The groups' places are put back
        /// and the files made are deleted.
        /// </summary>
        private void TestFileMenus()
        {
            string sFolder = Path.Combine(Path.GetTempPath(), modGlobalConstants.PRODUCT_NAME + " Test " + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(sFolder);
            try
            {
                string sFile = Path.Combine(sFolder, "Groups Location.ini");
                Dictionary<CGroup, Point?> colLocations = SaveLocations();
                World().BackupGroupsLocation(sFile);
                int nWritten = File.Exists(sFile) ? File.ReadAllLines(sFile).Count(l => l.Contains("=")) : 0;
                Step(string.Format("Backup Groups Location: the places of {0} groups written to {1}", nWritten, sFile), nWritten == colLocations.Count);
                CGroup oGroup = colLocations.Keys.FirstOrDefault();
                if (oGroup != null)
                {
                    Point oBacked = PlaceInSector(oGroup);
                    World().MoveGroup(oGroup, new Point(oGroup.Bounds.X + 30, oGroup.Bounds.Y + 20));
                    int nRestored = World().RestoreGroupsLocation(sFile);
                    Step(string.Format("Restore Groups Location: {0} groups placed, {1} back at {2}", nRestored, oGroup.Name, PlaceInSector(oGroup)), nRestored == colLocations.Count && PlaceInSector(oGroup) == oBacked);
                }
                PutBackLocations(colLocations);

                File.Copy(frmImportSettings.SettingsFile(modAppUtils.AppPath), frmImportSettings.SettingsFile(sFolder));
                int nSectors = World().Sectors.Count;
                string sError = null;
                bool bImported = frmImportSettings.ImportSettings(sFolder, ref sError);
                if (bImported)
                    ReloadSettings();
                Step("Import Prior Settings: a copy of this install's settings imported" + (bImported ? string.Format(", the map's {0} sectors read again", World().Sectors.Count) : ": " + sError), bImported && World().Sectors.Count == nSectors);

                if (Step("the web settings " + WebIniPath() + " exist", File.Exists(WebIniPath())))
                    foreach (string sItem in masWebItems)
                        modOTError.Log("Test {0}: Help {1}: {2}", msArea, sItem, CIni.LoadStringFromIni(WebIniPath(), "URLS", sItem, "(no address)"));
            }
            finally
            {
                Directory.Delete(sFolder, true);
            }
        }

        /// <summary>Error Handling: each part's error-handling test (Solved) is handled in the part, nothing escapes it.</summary>
        private void TestErrorHandling()
        {
            foreach (KeyValuePair<string, Action> oPart in new[] {
                Area("Controls", mnuTestErrorHandlingControlsSolvedClick), Area("Graphs", mnuTestErrorHandlingGraphsSolvedClick),
                Area("Indicator", mnuTestErrorHandlingIndicatorSolvedClick), Area("Measure", mnuTestErrorHandlingMeasureSolvedClick),
                Area("LoadSave", mnuTestErrorHandlingLoadSaveSolvedClick), Area("ReportingEngine", mnuTestErrorHandlingReportingEngineSolvedClick) })
            {
                Exception oEscaped = null;
                try
                {
                    oPart.Value();
                }
                catch (Exception ex)
                {
                    oEscaped = ex;
                }
                Step("ErrorHandling " + oPart.Key + " Solved: " + (oEscaped == null ? "handled in the part" : "an error escaped: " + oEscaped.Message), oEscaped == null);
            }
            modOTError.Log("Test {0}: ErrorHandling ExchangeMgr: not run, there is no exchange manager in the program", msArea);
        }

        /// <summary>Locale: set to international the culture writes numbers otherwise, reset to English as before.</summary>
        private void TestLocale()
        {
            System.Globalization.CultureInfo oBefore = System.Threading.Thread.CurrentThread.CurrentCulture;
            mnuTestLocaleSetToInternationalClick();
            string sInternational = 1234.5.ToString("N1");
            Step("Locale Set To International: " + System.Threading.Thread.CurrentThread.CurrentCulture.Name + " writes " + sInternational, sInternational != 1234.5.ToString("N1", new System.Globalization.CultureInfo(ENGLISH_LOCALE)));
            mnuTestLocaleResetToEnglishClick();
            Step("Locale Reset To English: " + System.Threading.Thread.CurrentThread.CurrentCulture.Name + " writes " + 1234.5.ToString("N1"), System.Threading.Thread.CurrentThread.CurrentCulture.Name == ENGLISH_LOCALE);
            if (oBefore.Name != ENGLISH_LOCALE)
                SetLocale(oBefore.Name);
        }
    }
}
