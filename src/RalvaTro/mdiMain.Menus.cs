/*
 * Builds the main window as an MDI container whose menu bar holds View, Tools, Help and Test
 * menus, and forwards each View, Tools and Help command to the matching method of
 * modMain.goConverted. The constructor first creates every item, each captioned through
 * modLocalize.TL, and only then passes the finished form to CMainController.UpdateViewItems. Every
 * handler makes its one call inside a try whose exception filter hands the exception first to
 * SetProjectErrorFilter and then to modOTError for native stack text. Only when both return true
 * is the error logged and the Visual Basic Err state cleared; otherwise the exception leaves the
 * handler.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Windows.Forms;
using DravoNo;

namespace RalvaTro
{
    /// <summary>
    /// The designer half of the main window: the MDI container with its View, Tools, Help and Test
    /// menus, built from the menu items whose property wrappers (mdiMain.Designer.cs) wire each item to
    /// its handler, and the handlers of the View, Tools and Help items.
    /// </summary>
    public partial class mdiMain
    {
        /// <summary>The COM class interface of the main window.</summary>
        public interface _mdiMain
        {
        }

        /// <summary>
        /// Items and separators of the View, Tools and Help menus, plus the Test menu's All Short
        /// Run, All Full Run, separator and two Locale items; InitializeComponent reaches these
        /// through the same names without the leading underscore.
        /// </summary>
        private ToolStripMenuItem _mnuEditBackupGroupsLocation;
        private ToolStripMenuItem _mnuEditResetGroupsLocation;
        private ToolStripMenuItem _mnuEditRestoreGroupsLocation;
        private ToolStripMenuItem _mnuHelp;
        private ToolStripMenuItem _mnuHelpAbout;
        private ToolStripMenuItem _mnuHelpContents;
        private ToolStripMenuItem _mnuHelpForum;
        private ToolStripMenuItem _mnuHelpIndicatorsSystems;
        private ToolStripMenuItem _mnuHelpManual0;
        private ToolStripMenuItem _mnuHelpManuals;
        private ToolStripMenuItem _mnuHelpNirvanaClub;
        private ToolStripMenuItem _mnuHelpNirvanaOnTheWeb;
        private ToolStripMenuItem _mnuHelpRegistration;
        private ToolStripMenuItem _mnuHelpTechnicalSupport;
        private ToolStripMenuItem _mnuHelpTutorials;
        private ToolStripMenuItem _mnuHelpVelmeVikHome;
        private ToolStripMenuItem _mnuTestAllFullRun;
        private ToolStripMenuItem _mnuTestAllShortRun;
        private ToolStripMenuItem _mnuTestLocaleResetToEnglish;
        private ToolStripMenuItem _mnuTestLocaleSetToInternational;
        private ToolStripMenuItem _mnuTools;
        private ToolStripMenuItem _mnuToolsDisableGeometryServer;
        private ToolStripMenuItem _mnuToolsDisconnect;
        private ToolStripMenuItem _mnuToolsEnableGeometryServer;
        private ToolStripMenuItem _mnuToolsImportPriorSettings;
        private ToolStripMenuItem _mnuToolsInitializeDatafeed;
        private ToolStripMenuItem _mnuToolsOptions;
        private ToolStripMenuItem _mnuView;
        private ToolStripMenuItem _mnuViewBrokerage;
        private ToolStripMenuItem _mnuViewCheckSpeed;
        private ToolStripMenuItem _mnuViewFulcrumManager;
        private ToolStripMenuItem _mnuViewList2;
        private ToolStripMenuItem _mnuViewList;
        private ToolStripMenuItem _mnuViewPatternsFeature;
        private ToolStripMenuItem _mnuViewPlaybackFeature;
        private ToolStripMenuItem _mnuViewPositions;
        private ToolStripMenuItem _mnuViewQuickTrade;
        private ToolStripMenuItem _mnuViewReset;
        private ToolStripSeparator _mnuHelpSeparator1;
        private ToolStripSeparator _mnuHelpSeparator2;
        private ToolStripSeparator _mnuTestSeparator;
        private ToolStripSeparator _mnuToolsSeparator1;
        private ToolStripSeparator _mnuToolsSeparator21;
        private ToolStripSeparator _mnuToolsSeparator2;
        private ToolStripSeparator _mnuToolsSeparator3;
        private ToolStripSeparator _mnuViewSeparator;
        /// <summary>
        /// The form's main menu strip, set as MainMenuStrip; its four top items are, in order,
        /// View, Tools, Help and Test.
        /// </summary>
        internal MenuStrip MenuStrip1;
        /// <summary>
        /// The Test menu and its other items, internal so code elsewhere in the assembly can reach
        /// them; each leaf among them gets its Click handler in InitializeComponent, while mnuTest
        /// and the Error Handling parent items get none.
        /// </summary>
        internal ToolStripMenuItem mnuTest;
        internal ToolStripMenuItem mnuTestSmoke;
        internal ToolStripMenuItem mnuTestFullTest;
        internal ToolStripMenuItem mnuTestAlerts;
        internal ToolStripMenuItem mnuTestChartBook;
        internal ToolStripMenuItem mnuTestCharting;
        internal ToolStripMenuItem mnuTestDataFeeds;
        internal ToolStripMenuItem mnuTestSizing;
        internal ToolStripMenuItem mnuTestTBOs;
        internal ToolStripMenuItem mnuTestProfiles;
        internal ToolStripMenuItem mnuTestEditList;
        internal ToolStripMenuItem mnuTestExchangeInfo;
        internal ToolStripMenuItem mnuTestFileMenus;
        internal ToolStripMenuItem mnuTestErrorHandling;
        internal ToolStripMenuItem mnuTestErrorHandlingSolved;
        internal ToolStripMenuItem mnuTestErrorHandlingUnsolved;
        internal ToolStripMenuItem mnuTestErrorHandlingExchangeMgr;
        internal ToolStripMenuItem mnuTestErrorHandlingExchangeMgrSolved;
        internal ToolStripMenuItem mnuTestErrorHandlingExchangeMgrUnSolved;
        internal ToolStripMenuItem mnuTestErrorHandlingGraphs;
        internal ToolStripMenuItem mnuTestErrorHandlingGraphsSolved;
        internal ToolStripMenuItem mnuTestErrorHandlingGraphsUnsolved;
        internal ToolStripMenuItem mnuTestErrorHandlingIndicator;
        internal ToolStripMenuItem mnuTestErrorHandlingIndicatorSolved;
        internal ToolStripMenuItem mnuTestErrorHandlingIndicatorUnsolved;
        internal ToolStripMenuItem mnuTestErrorHandlingMeasure;
        internal ToolStripMenuItem mnuTestErrorHandlingMeasureSolved;
        internal ToolStripMenuItem mnuTestErrorHandlingMeasureUnsolved;
        internal ToolStripMenuItem mnuTestErrorHandlingLoadSave;
        internal ToolStripMenuItem mnuTestErrorHandlingLoadSaveSolved;
        internal ToolStripMenuItem mnuTestErrorHandlingLoadSaveUnsolved;
        internal ToolStripMenuItem mnuTestErrorHandlingControls;
        internal ToolStripMenuItem mnuTestErrorHandlingControlsSolved;
        internal ToolStripMenuItem mnuTestErrorHandlingControlsUnsolved;
        internal ToolStripMenuItem mnuTestErrorHandlingReportingEngine;
        internal ToolStripMenuItem mnuTestErrorHandlingReportingEngineSolved;
        internal ToolStripMenuItem mnuTestErrorHandlingReportingEngineUnsolved;

        public mdiMain()
        {
            InitializeComponent();
            // Runs only after InitializeComponent, because before that every menu field of the
            // form passed here is still null.
            CMainController.UpdateViewItems(this);
        }

        /// <summary>
        /// Creates every item first, then fills each menu's DropDownItems in the order shown on
        /// screen, and names and captions each item. Captions go through modLocalize.TL once, so
        /// they are in the language active when the window is built and this method does not redo
        /// them if the locale changes later. Separators get a name only. The Tools menu also holds
        /// items named mnuEdit... and mnuView... (Backup, Restore and Reset Groups Location, Reset,
        /// Check Speed), so a name's prefix does not tell which menu shows the item. The title is
        /// PRODUCT_NAME_FULL, the one text not passed through TL.
        /// </summary>
        private void InitializeComponent()
        {
            this.MenuStrip1 = new MenuStrip();
            this.mnuView = new ToolStripMenuItem();
            this.mnuViewList = new ToolStripMenuItem();
            this.mnuViewList2 = new ToolStripMenuItem();
            this.mnuViewBrokerage = new ToolStripMenuItem();
            this.mnuViewQuickTrade = new ToolStripMenuItem();
            this.mnuViewPositions = new ToolStripMenuItem();
            this.mnuViewFulcrumManager = new ToolStripMenuItem();
            this.mnuViewSeparator = new ToolStripSeparator();
            this.mnuViewPlaybackFeature = new ToolStripMenuItem();
            this.mnuViewPatternsFeature = new ToolStripMenuItem();
            this.mnuTools = new ToolStripMenuItem();
            this.mnuToolsInitializeDatafeed = new ToolStripMenuItem();
            this.mnuToolsDisconnect = new ToolStripMenuItem();
            this.mnuToolsSeparator1 = new ToolStripSeparator();
            this.mnuToolsEnableGeometryServer = new ToolStripMenuItem();
            this.mnuToolsDisableGeometryServer = new ToolStripMenuItem();
            this.mnuToolsSeparator2 = new ToolStripSeparator();
            this.mnuEditBackupGroupsLocation = new ToolStripMenuItem();
            this.mnuEditRestoreGroupsLocation = new ToolStripMenuItem();
            this.mnuToolsSeparator21 = new ToolStripSeparator();
            this.mnuEditResetGroupsLocation = new ToolStripMenuItem();
            this.mnuViewReset = new ToolStripMenuItem();
            this.mnuToolsSeparator3 = new ToolStripSeparator();
            this.mnuViewCheckSpeed = new ToolStripMenuItem();
            this.mnuToolsImportPriorSettings = new ToolStripMenuItem();
            this.mnuToolsOptions = new ToolStripMenuItem();
            this.mnuHelp = new ToolStripMenuItem();
            this.mnuHelpTutorials = new ToolStripMenuItem();
            this.mnuHelpContents = new ToolStripMenuItem();
            this.mnuHelpIndicatorsSystems = new ToolStripMenuItem();
            this.mnuHelpManuals = new ToolStripMenuItem();
            this.mnuHelpManual0 = new ToolStripMenuItem();
            this.mnuHelpNirvanaOnTheWeb = new ToolStripMenuItem();
            this.mnuHelpVelmeVikHome = new ToolStripMenuItem();
            this.mnuHelpTechnicalSupport = new ToolStripMenuItem();
            this.mnuHelpForum = new ToolStripMenuItem();
            this.mnuHelpNirvanaClub = new ToolStripMenuItem();
            this.mnuHelpSeparator2 = new ToolStripSeparator();
            this.mnuHelpRegistration = new ToolStripMenuItem();
            this.mnuHelpSeparator1 = new ToolStripSeparator();
            this.mnuHelpAbout = new ToolStripMenuItem();
            this.mnuTest = new ToolStripMenuItem();
            this.mnuTestAllShortRun = new ToolStripMenuItem();
            this.mnuTestAllFullRun = new ToolStripMenuItem();
            this.mnuTestSmoke = new ToolStripMenuItem();
            this.mnuTestFullTest = new ToolStripMenuItem();
            this.mnuTestAlerts = new ToolStripMenuItem();
            this.mnuTestChartBook = new ToolStripMenuItem();
            this.mnuTestCharting = new ToolStripMenuItem();
            this.mnuTestDataFeeds = new ToolStripMenuItem();
            this.mnuTestSizing = new ToolStripMenuItem();
            this.mnuTestTBOs = new ToolStripMenuItem();
            this.mnuTestProfiles = new ToolStripMenuItem();
            this.mnuTestEditList = new ToolStripMenuItem();
            this.mnuTestExchangeInfo = new ToolStripMenuItem();
            this.mnuTestFileMenus = new ToolStripMenuItem();
            this.mnuTestSeparator = new ToolStripSeparator();
            this.mnuTestErrorHandling = new ToolStripMenuItem();
            this.mnuTestErrorHandlingSolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingUnsolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingExchangeMgr = new ToolStripMenuItem();
            this.mnuTestErrorHandlingExchangeMgrSolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingExchangeMgrUnSolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingGraphs = new ToolStripMenuItem();
            this.mnuTestErrorHandlingGraphsSolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingGraphsUnsolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingIndicator = new ToolStripMenuItem();
            this.mnuTestErrorHandlingIndicatorSolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingIndicatorUnsolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingMeasure = new ToolStripMenuItem();
            this.mnuTestErrorHandlingMeasureSolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingMeasureUnsolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingLoadSave = new ToolStripMenuItem();
            this.mnuTestErrorHandlingLoadSaveSolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingLoadSaveUnsolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingControls = new ToolStripMenuItem();
            this.mnuTestErrorHandlingControlsSolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingControlsUnsolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingReportingEngine = new ToolStripMenuItem();
            this.mnuTestErrorHandlingReportingEngineSolved = new ToolStripMenuItem();
            this.mnuTestErrorHandlingReportingEngineUnsolved = new ToolStripMenuItem();
            this.mnuTestLocaleSetToInternational = new ToolStripMenuItem();
            this.mnuTestLocaleResetToEnglish = new ToolStripMenuItem();
            this.mnuView.DropDownItems.AddRange(new ToolStripItem[] { this.mnuViewList, this.mnuViewList2, this.mnuViewBrokerage, this.mnuViewQuickTrade, this.mnuViewPositions, this.mnuViewFulcrumManager, this.mnuViewSeparator, this.mnuViewPlaybackFeature, this.mnuViewPatternsFeature });
            this.mnuView.Name = "mnuView";
            this.mnuView.Text = modLocalize.TL("View");
            this.mnuViewList.Name = "mnuViewList";
            this.mnuViewList.Text = modLocalize.TL("List");
            this.mnuViewList2.Name = "mnuViewList2";
            this.mnuViewList2.Text = modLocalize.TL("List 2");
            this.mnuViewBrokerage.Name = "mnuViewBrokerage";
            this.mnuViewBrokerage.Text = modLocalize.TL("Brokerage");
            this.mnuViewQuickTrade.Name = "mnuViewQuickTrade";
            this.mnuViewQuickTrade.Text = modLocalize.TL("Quick Trade");
            this.mnuViewPositions.Name = "mnuViewPositions";
            this.mnuViewPositions.Text = modLocalize.TL("Positions");
            this.mnuViewFulcrumManager.Name = "mnuViewFulcrumManager";
            this.mnuViewFulcrumManager.Text = modLocalize.TL("Fulcrum Manager");
            this.mnuViewSeparator.Name = "mnuViewSeparator";
            this.mnuViewPlaybackFeature.Name = "mnuViewPlaybackFeature";
            this.mnuViewPlaybackFeature.Text = modLocalize.TL("Playback Feature");
            this.mnuViewPatternsFeature.Name = "mnuViewPatternsFeature";
            this.mnuViewPatternsFeature.Text = modLocalize.TL("Patterns Feature");
            this.mnuTools.DropDownItems.AddRange(new ToolStripItem[] { this.mnuToolsInitializeDatafeed, this.mnuToolsDisconnect, this.mnuToolsSeparator1, this.mnuToolsEnableGeometryServer, this.mnuToolsDisableGeometryServer, this.mnuToolsSeparator2, this.mnuEditBackupGroupsLocation, this.mnuEditRestoreGroupsLocation, this.mnuToolsSeparator21, this.mnuEditResetGroupsLocation, this.mnuViewReset, this.mnuToolsSeparator3, this.mnuViewCheckSpeed, this.mnuToolsImportPriorSettings, this.mnuToolsOptions });
            this.mnuTools.Name = "mnuTools";
            this.mnuTools.Text = modLocalize.TL("Tools");
            this.mnuToolsInitializeDatafeed.Name = "mnuToolsInitializeDatafeed";
            this.mnuToolsInitializeDatafeed.Text = modLocalize.TL("Initialize Datafeed");
            this.mnuToolsDisconnect.Name = "mnuToolsDisconnect";
            this.mnuToolsDisconnect.Text = modLocalize.TL("Disconnect");
            this.mnuToolsSeparator1.Name = "mnuToolsSeparator1";
            this.mnuToolsEnableGeometryServer.Name = "mnuToolsEnableGeometryServer";
            this.mnuToolsEnableGeometryServer.Text = modLocalize.TL("Enable Geometry Server");
            this.mnuToolsDisableGeometryServer.Name = "mnuToolsDisableGeometryServer";
            this.mnuToolsDisableGeometryServer.Text = modLocalize.TL("Disable Geometry Server");
            this.mnuToolsSeparator2.Name = "mnuToolsSeparator2";
            this.mnuEditBackupGroupsLocation.Name = "mnuEditBackupGroupsLocation";
            this.mnuEditBackupGroupsLocation.Text = modLocalize.TL("Backup Groups Location");
            this.mnuEditRestoreGroupsLocation.Name = "mnuEditRestoreGroupsLocation";
            this.mnuEditRestoreGroupsLocation.Text = modLocalize.TL("Restore Groups Location");
            this.mnuToolsSeparator21.Name = "mnuToolsSeparator21";
            this.mnuEditResetGroupsLocation.Name = "mnuEditResetGroupsLocation";
            this.mnuEditResetGroupsLocation.Text = modLocalize.TL("Reset Groups Location");
            this.mnuViewReset.Name = "mnuViewReset";
            this.mnuViewReset.Text = modLocalize.TL("Reset");
            this.mnuToolsSeparator3.Name = "mnuToolsSeparator3";
            this.mnuViewCheckSpeed.Name = "mnuViewCheckSpeed";
            this.mnuViewCheckSpeed.Text = modLocalize.TL("Check Speed");
            this.mnuToolsImportPriorSettings.Name = "mnuToolsImportPriorSettings";
            this.mnuToolsImportPriorSettings.Text = modLocalize.TL("Import Prior Settings");
            this.mnuToolsOptions.Name = "mnuToolsOptions";
            this.mnuToolsOptions.Text = modLocalize.TL("Options");
            this.mnuHelp.DropDownItems.AddRange(new ToolStripItem[] { this.mnuHelpTutorials, this.mnuHelpContents, this.mnuHelpIndicatorsSystems, this.mnuHelpManuals, this.mnuHelpNirvanaOnTheWeb, this.mnuHelpSeparator2, this.mnuHelpRegistration, this.mnuHelpSeparator1, this.mnuHelpAbout });
            this.mnuHelp.Name = "mnuHelp";
            this.mnuHelp.Text = modLocalize.TL("Help");
            this.mnuHelpTutorials.Name = "mnuHelpTutorials";
            this.mnuHelpTutorials.Text = modLocalize.TL("Tutorials");
            this.mnuHelpContents.Name = "mnuHelpContents";
            this.mnuHelpContents.Text = modLocalize.TL("Contents");
            this.mnuHelpIndicatorsSystems.Name = "mnuHelpIndicatorsSystems";
            this.mnuHelpIndicatorsSystems.Text = modLocalize.TL("Indicators Systems");
            this.mnuHelpManuals.DropDownItems.AddRange(new ToolStripItem[] { this.mnuHelpManual0 });
            this.mnuHelpManuals.Name = "mnuHelpManuals";
            this.mnuHelpManuals.Text = modLocalize.TL("Manuals");
            this.mnuHelpManual0.Name = "mnuHelpManual0";
            this.mnuHelpManual0.Text = modLocalize.TL("Manual 0");
            this.mnuHelpNirvanaOnTheWeb.DropDownItems.AddRange(new ToolStripItem[] { this.mnuHelpVelmeVikHome, this.mnuHelpTechnicalSupport, this.mnuHelpForum, this.mnuHelpNirvanaClub });
            this.mnuHelpNirvanaOnTheWeb.Name = "mnuHelpNirvanaOnTheWeb";
            this.mnuHelpNirvanaOnTheWeb.Text = modLocalize.TL("Nirvana On The Web");
            this.mnuHelpVelmeVikHome.Name = "mnuHelpVelmeVikHome";
            this.mnuHelpVelmeVikHome.Text = modLocalize.TL("VelmeVik Home");
            this.mnuHelpTechnicalSupport.Name = "mnuHelpTechnicalSupport";
            this.mnuHelpTechnicalSupport.Text = modLocalize.TL("Technical Support");
            this.mnuHelpForum.Name = "mnuHelpForum";
            this.mnuHelpForum.Text = modLocalize.TL("Forum");
            this.mnuHelpNirvanaClub.Name = "mnuHelpNirvanaClub";
            this.mnuHelpNirvanaClub.Text = modLocalize.TL("Nirvana Club");
            this.mnuHelpSeparator2.Name = "mnuHelpSeparator2";
            this.mnuHelpRegistration.Name = "mnuHelpRegistration";
            this.mnuHelpRegistration.Text = modLocalize.TL("Registration");
            this.mnuHelpSeparator1.Name = "mnuHelpSeparator1";
            this.mnuHelpAbout.Name = "mnuHelpAbout";
            this.mnuHelpAbout.Text = modLocalize.TL("About");
            this.mnuTest.DropDownItems.AddRange(new ToolStripItem[] { this.mnuTestAllShortRun, this.mnuTestAllFullRun, this.mnuTestSmoke, this.mnuTestFullTest, this.mnuTestAlerts, this.mnuTestChartBook, this.mnuTestCharting, this.mnuTestDataFeeds, this.mnuTestSizing, this.mnuTestTBOs, this.mnuTestProfiles, this.mnuTestEditList, this.mnuTestExchangeInfo, this.mnuTestFileMenus, this.mnuTestSeparator, this.mnuTestErrorHandling, this.mnuTestLocaleSetToInternational, this.mnuTestLocaleResetToEnglish });
            this.mnuTest.Name = "mnuTest";
            this.mnuTest.Text = modLocalize.TL("Test");
            this.mnuTestAllShortRun.Name = "mnuTestAllShortRun";
            this.mnuTestAllShortRun.Text = modLocalize.TL("All Short Run");
            this.mnuTestAllFullRun.Name = "mnuTestAllFullRun";
            this.mnuTestAllFullRun.Text = modLocalize.TL("All Full Run");
            this.mnuTestSmoke.Name = "mnuTestSmoke";
            this.mnuTestSmoke.Text = modLocalize.TL("Smoke");
            this.mnuTestFullTest.Name = "mnuTestFullTest";
            this.mnuTestFullTest.Text = modLocalize.TL("Full Test");
            this.mnuTestAlerts.Name = "mnuTestAlerts";
            this.mnuTestAlerts.Text = modLocalize.TL("Alerts");
            this.mnuTestChartBook.Name = "mnuTestChartBook";
            this.mnuTestChartBook.Text = modLocalize.TL("Chart Book");
            this.mnuTestCharting.Name = "mnuTestCharting";
            this.mnuTestCharting.Text = modLocalize.TL("Charting");
            this.mnuTestDataFeeds.Name = "mnuTestDataFeeds";
            this.mnuTestDataFeeds.Text = modLocalize.TL("Data Feeds");
            this.mnuTestSizing.Name = "mnuTestSizing";
            this.mnuTestSizing.Text = modLocalize.TL("Sizing");
            this.mnuTestTBOs.Name = "mnuTestTBOs";
            this.mnuTestTBOs.Text = modLocalize.TL("TBOs");
            this.mnuTestProfiles.Name = "mnuTestProfiles";
            this.mnuTestProfiles.Text = modLocalize.TL("Profiles");
            this.mnuTestEditList.Name = "mnuTestEditList";
            this.mnuTestEditList.Text = modLocalize.TL("Edit List");
            this.mnuTestExchangeInfo.Name = "mnuTestExchangeInfo";
            this.mnuTestExchangeInfo.Text = modLocalize.TL("Exchange Info");
            this.mnuTestFileMenus.Name = "mnuTestFileMenus";
            this.mnuTestFileMenus.Text = modLocalize.TL("File Menus");
            this.mnuTestSeparator.Name = "mnuTestSeparator";
            this.mnuTestErrorHandling.DropDownItems.AddRange(new ToolStripItem[] { this.mnuTestErrorHandlingSolved, this.mnuTestErrorHandlingUnsolved, this.mnuTestErrorHandlingExchangeMgr, this.mnuTestErrorHandlingGraphs, this.mnuTestErrorHandlingIndicator, this.mnuTestErrorHandlingMeasure, this.mnuTestErrorHandlingLoadSave, this.mnuTestErrorHandlingControls, this.mnuTestErrorHandlingReportingEngine });
            this.mnuTestErrorHandling.Name = "mnuTestErrorHandling";
            this.mnuTestErrorHandling.Text = modLocalize.TL("Error Handling");
            this.mnuTestErrorHandlingSolved.Name = "mnuTestErrorHandlingSolved";
            this.mnuTestErrorHandlingSolved.Text = modLocalize.TL("Solved");
            this.mnuTestErrorHandlingUnsolved.Name = "mnuTestErrorHandlingUnsolved";
            this.mnuTestErrorHandlingUnsolved.Text = modLocalize.TL("Unsolved");
            this.mnuTestErrorHandlingExchangeMgr.DropDownItems.AddRange(new ToolStripItem[] { this.mnuTestErrorHandlingExchangeMgrSolved, this.mnuTestErrorHandlingExchangeMgrUnSolved });
            this.mnuTestErrorHandlingExchangeMgr.Name = "mnuTestErrorHandlingExchangeMgr";
            this.mnuTestErrorHandlingExchangeMgr.Text = modLocalize.TL("Exchange Mgr");
            this.mnuTestErrorHandlingExchangeMgrSolved.Name = "mnuTestErrorHandlingExchangeMgrSolved";
            this.mnuTestErrorHandlingExchangeMgrSolved.Text = modLocalize.TL("Solved");
            this.mnuTestErrorHandlingExchangeMgrUnSolved.Name = "mnuTestErrorHandlingExchangeMgrUnSolved";
            this.mnuTestErrorHandlingExchangeMgrUnSolved.Text = modLocalize.TL("Unsolved");
            this.mnuTestErrorHandlingGraphs.DropDownItems.AddRange(new ToolStripItem[] { this.mnuTestErrorHandlingGraphsSolved, this.mnuTestErrorHandlingGraphsUnsolved });
            this.mnuTestErrorHandlingGraphs.Name = "mnuTestErrorHandlingGraphs";
            this.mnuTestErrorHandlingGraphs.Text = modLocalize.TL("Graphs");
            this.mnuTestErrorHandlingGraphsSolved.Name = "mnuTestErrorHandlingGraphsSolved";
            this.mnuTestErrorHandlingGraphsSolved.Text = modLocalize.TL("Solved");
            this.mnuTestErrorHandlingGraphsUnsolved.Name = "mnuTestErrorHandlingGraphsUnsolved";
            this.mnuTestErrorHandlingGraphsUnsolved.Text = modLocalize.TL("Unsolved");
            this.mnuTestErrorHandlingIndicator.DropDownItems.AddRange(new ToolStripItem[] { this.mnuTestErrorHandlingIndicatorSolved, this.mnuTestErrorHandlingIndicatorUnsolved });
            this.mnuTestErrorHandlingIndicator.Name = "mnuTestErrorHandlingIndicator";
            this.mnuTestErrorHandlingIndicator.Text = modLocalize.TL("Indicator");
            this.mnuTestErrorHandlingIndicatorSolved.Name = "mnuTestErrorHandlingIndicatorSolved";
            this.mnuTestErrorHandlingIndicatorSolved.Text = modLocalize.TL("Solved");
            this.mnuTestErrorHandlingIndicatorUnsolved.Name = "mnuTestErrorHandlingIndicatorUnsolved";
            this.mnuTestErrorHandlingIndicatorUnsolved.Text = modLocalize.TL("Unsolved");
            this.mnuTestErrorHandlingMeasure.DropDownItems.AddRange(new ToolStripItem[] { this.mnuTestErrorHandlingMeasureSolved, this.mnuTestErrorHandlingMeasureUnsolved });
            this.mnuTestErrorHandlingMeasure.Name = "mnuTestErrorHandlingMeasure";
            this.mnuTestErrorHandlingMeasure.Text = modLocalize.TL("Measure");
            this.mnuTestErrorHandlingMeasureSolved.Name = "mnuTestErrorHandlingMeasureSolved";
            this.mnuTestErrorHandlingMeasureSolved.Text = modLocalize.TL("Solved");
            this.mnuTestErrorHandlingMeasureUnsolved.Name = "mnuTestErrorHandlingMeasureUnsolved";
            this.mnuTestErrorHandlingMeasureUnsolved.Text = modLocalize.TL("Unsolved");
            this.mnuTestErrorHandlingLoadSave.DropDownItems.AddRange(new ToolStripItem[] { this.mnuTestErrorHandlingLoadSaveSolved, this.mnuTestErrorHandlingLoadSaveUnsolved });
            this.mnuTestErrorHandlingLoadSave.Name = "mnuTestErrorHandlingLoadSave";
            this.mnuTestErrorHandlingLoadSave.Text = modLocalize.TL("Load Save");
            this.mnuTestErrorHandlingLoadSaveSolved.Name = "mnuTestErrorHandlingLoadSaveSolved";
            this.mnuTestErrorHandlingLoadSaveSolved.Text = modLocalize.TL("Solved");
            this.mnuTestErrorHandlingLoadSaveUnsolved.Name = "mnuTestErrorHandlingLoadSaveUnsolved";
            this.mnuTestErrorHandlingLoadSaveUnsolved.Text = modLocalize.TL("Unsolved");
            this.mnuTestErrorHandlingControls.DropDownItems.AddRange(new ToolStripItem[] { this.mnuTestErrorHandlingControlsSolved, this.mnuTestErrorHandlingControlsUnsolved });
            this.mnuTestErrorHandlingControls.Name = "mnuTestErrorHandlingControls";
            this.mnuTestErrorHandlingControls.Text = modLocalize.TL("Controls");
            this.mnuTestErrorHandlingControlsSolved.Name = "mnuTestErrorHandlingControlsSolved";
            this.mnuTestErrorHandlingControlsSolved.Text = modLocalize.TL("Solved");
            this.mnuTestErrorHandlingControlsUnsolved.Name = "mnuTestErrorHandlingControlsUnsolved";
            this.mnuTestErrorHandlingControlsUnsolved.Text = modLocalize.TL("Unsolved");
            this.mnuTestErrorHandlingReportingEngine.DropDownItems.AddRange(new ToolStripItem[] { this.mnuTestErrorHandlingReportingEngineSolved, this.mnuTestErrorHandlingReportingEngineUnsolved });
            this.mnuTestErrorHandlingReportingEngine.Name = "mnuTestErrorHandlingReportingEngine";
            this.mnuTestErrorHandlingReportingEngine.Text = modLocalize.TL("Reporting Engine");
            this.mnuTestErrorHandlingReportingEngineSolved.Name = "mnuTestErrorHandlingReportingEngineSolved";
            this.mnuTestErrorHandlingReportingEngineSolved.Text = modLocalize.TL("Solved");
            this.mnuTestErrorHandlingReportingEngineUnsolved.Name = "mnuTestErrorHandlingReportingEngineUnsolved";
            this.mnuTestErrorHandlingReportingEngineUnsolved.Text = modLocalize.TL("Unsolved");
            this.mnuTestLocaleSetToInternational.Name = "mnuTestLocaleSetToInternational";
            this.mnuTestLocaleSetToInternational.Text = modLocalize.TL("Locale Set To International");
            this.mnuTestLocaleResetToEnglish.Name = "mnuTestLocaleResetToEnglish";
            this.mnuTestLocaleResetToEnglish.Text = modLocalize.TL("Locale Reset To English");
            this.mnuTestSmoke.Click += new EventHandler(this.mnuTestSmoke_Click);
            this.mnuTestFullTest.Click += new EventHandler(this.mnuTestFullTest_Click);
            this.mnuTestAlerts.Click += new EventHandler(this.mnuTestAlerts_Click);
            this.mnuTestChartBook.Click += new EventHandler(this.mnuTestChartBook_Click);
            this.mnuTestCharting.Click += new EventHandler(this.mnuTestCharting_Click);
            this.mnuTestDataFeeds.Click += new EventHandler(this.mnuTestDataFeeds_Click);
            this.mnuTestSizing.Click += new EventHandler(this.mnuTestSizing_Click);
            this.mnuTestTBOs.Click += new EventHandler(this.mnuTestTBOs_Click);
            this.mnuTestProfiles.Click += new EventHandler(this.mnuTestProfiles_Click);
            this.mnuTestEditList.Click += new EventHandler(this.mnuTestEditList_Click);
            this.mnuTestExchangeInfo.Click += new EventHandler(this.mnuTestExchangeInfo_Click);
            this.mnuTestFileMenus.Click += new EventHandler(this.mnuTestFileMenus_Click);
            this.mnuTestErrorHandlingSolved.Click += new EventHandler(this.mnuTestErrorHandlingSolved_Click);
            this.mnuTestErrorHandlingUnsolved.Click += new EventHandler(this.mnuTestErrorHandlingUnsolved_Click);
            this.mnuTestErrorHandlingExchangeMgrSolved.Click += new EventHandler(this.mnuTestErrorHandlingExchangeMgrSolved_Click);
            this.mnuTestErrorHandlingExchangeMgrUnSolved.Click += new EventHandler(this.mnuTestErrorHandlingExchangeMgrUnSolved_Click);
            this.mnuTestErrorHandlingGraphsSolved.Click += new EventHandler(this.mnuTestErrorHandlingGraphsSolved_Click);
            this.mnuTestErrorHandlingGraphsUnsolved.Click += new EventHandler(this.mnuTestErrorHandlingGraphsUnsolved_Click);
            this.mnuTestErrorHandlingIndicatorSolved.Click += new EventHandler(this.mnuTestErrorHandlingIndicatorSolved_Click);
            this.mnuTestErrorHandlingIndicatorUnsolved.Click += new EventHandler(this.mnuTestErrorHandlingIndicatorUnsolved_Click);
            this.mnuTestErrorHandlingMeasureSolved.Click += new EventHandler(this.mnuTestErrorHandlingMeasureSolved_Click);
            this.mnuTestErrorHandlingMeasureUnsolved.Click += new EventHandler(this.mnuTestErrorHandlingMeasureUnsolved_Click);
            this.mnuTestErrorHandlingLoadSaveSolved.Click += new EventHandler(this.mnuTestErrorHandlingLoadSaveSolved_Click);
            this.mnuTestErrorHandlingLoadSaveUnsolved.Click += new EventHandler(this.mnuTestErrorHandlingLoadSaveUnsolved_Click);
            this.mnuTestErrorHandlingControlsSolved.Click += new EventHandler(this.mnuTestErrorHandlingControlsSolved_Click);
            this.mnuTestErrorHandlingControlsUnsolved.Click += new EventHandler(this.mnuTestErrorHandlingControlsUnsolved_Click);
            this.mnuTestErrorHandlingReportingEngineSolved.Click += new EventHandler(this.mnuTestErrorHandlingReportingEngineSolved_Click);
            this.mnuTestErrorHandlingReportingEngineUnsolved.Click += new EventHandler(this.mnuTestErrorHandlingReportingEngineUnsolved_Click);
            this.MenuStrip1.Items.AddRange(new ToolStripItem[] { this.mnuView, this.mnuTools, this.mnuHelp, this.mnuTest });
            this.MenuStrip1.Name = "MenuStrip1";
            this.ClientSize = new System.Drawing.Size(1024, 740);
            this.Controls.Add(this.MenuStrip1);
            this.IsMdiContainer = true;
            this.MainMenuStrip = this.MenuStrip1;
            this.Name = "mdiMain";
            this.Text = modGlobalConstants.PRODUCT_NAME_FULL;
        }

        /// <summary>
        /// Forwards View &gt; List to goConverted.mnuViewListClick; the try, filter and logging
        /// below recur unchanged in every handler of this file, only the called method differs.
        /// </summary>
        public void mnuViewList_Click(object eventSender, EventArgs eventArgs)
        {
            // Must be definitely assigned before it is passed by ref to FilterNativeException; if
            // that call leaves it empty, the logged text ends at the NATIVE EXCEPTION header with
            // nothing after it.
            string nativeStackInfo = string.Empty;
            try
            {
                // Any exception thrown by this call, however deep in the called code, reaches the
                // filter on the catch below before anything unwinds.
                modMain.goConverted.mnuViewListClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                // The filter ran while the throwing frames were still on the stack, which is when
                // exception pointers can be read. Because of &&, FilterNativeException is skipped
                // when SetProjectErrorFilter returns false, and a false result from either call
                // lets the exception propagate past this handler unlogged. The Err number and
                // description are read here as they stand, and the native text is appended after
                // the managed stack trace.
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                // Resets the Visual Basic Err object, so a later read of Err does not see this
                // error's number and description.
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards View &gt; List 2, the second View item, to its own method on goConverted,
        /// separate from the List command.
        /// </summary>
        public void mnuViewList2_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuViewList2Click();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards View &gt; Brokerage; an exception from mnuViewBrokerageClick is logged and
        /// swallowed here only when both filter calls return true.
        /// </summary>
        public void mnuViewBrokerage_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuViewBrokerageClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards View &gt; Quick Trade, the fourth item of the View menu.
        /// </summary>
        public void mnuViewQuickTrade_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuViewQuickTradeClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                // Every handler in this file passes true as the last argument of LogError.
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards View &gt; Positions to goConverted.mnuViewPositionsClick.
        /// </summary>
        public void mnuViewPositions_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuViewPositionsClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards View &gt; Fulcrum Manager, the last View item above the View separator.
        /// </summary>
        public void mnuViewFulcrumManager_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuViewFulcrumManagerClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards View &gt; Playback Feature, the first item below the View separator.
        /// </summary>
        public void mnuViewPlaybackFeature_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuViewPlaybackFeatureClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                // The header line keeps the managed trace and the native stack text apart inside
                // the one string handed to LogError.
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards View &gt; Patterns Feature, the last item of the View menu.
        /// </summary>
        public void mnuViewPatternsFeature_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuViewPatternsFeatureClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Handles a click on the Tools menu item itself rather than on one of its commands,
        /// forwarding it to goConverted.mnuToolsClick.
        /// </summary>
        public void mnuTools_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuToolsClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Tools &gt; Initialize Datafeed, the first Tools item, which sits above
        /// Disconnect and the first Tools separator.
        /// </summary>
        public void mnuToolsInitializeDatafeed_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuToolsInitializeDatafeedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Tools &gt; Disconnect to goConverted.mnuToolsDisconnectClick.
        /// </summary>
        public void mnuToolsDisconnect_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuToolsDisconnectClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Tools &gt; Enable Geometry Server; with Disable Geometry Server it forms the
        /// group between the first and second Tools separators.
        /// </summary>
        public void mnuToolsEnableGeometryServer_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuToolsEnableGeometryServerClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Tools &gt; Disable Geometry Server, the partner of the Enable item above, to
        /// its own method on goConverted.
        /// </summary>
        public void mnuToolsDisableGeometryServer_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuToolsDisableGeometryServerClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Backup Groups Location, which appears in the Tools menu despite the mnuEdit
        /// prefix of its name.
        /// </summary>
        public void mnuEditBackupGroupsLocation_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuEditBackupGroupsLocationClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Restore Groups Location, also shown in the Tools menu, directly after Backup
        /// Groups Location.
        /// </summary>
        public void mnuEditRestoreGroupsLocation_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuEditRestoreGroupsLocationClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Reset Groups Location, the first item below the Tools separator named
        /// mnuToolsSeparator21.
        /// </summary>
        public void mnuEditResetGroupsLocation_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuEditResetGroupsLocationClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards the Reset item, shown in the Tools menu despite its mnuView name, directly
        /// after Reset Groups Location.
        /// </summary>
        public void mnuViewReset_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuViewResetClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Check Speed, another mnuView-named item of the Tools menu, the first below the
        /// third Tools separator.
        /// </summary>
        public void mnuViewCheckSpeed_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuViewCheckSpeedClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Tools &gt; Import Prior Settings to
        /// goConverted.mnuToolsImportPriorSettingsClick.
        /// </summary>
        public void mnuToolsImportPriorSettings_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuToolsImportPriorSettingsClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Tools &gt; Options, the last item of the Tools menu.
        /// </summary>
        public void mnuToolsOptions_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuToolsOptionsClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Help &gt; Tutorials, the first item of the Help menu.
        /// </summary>
        public void mnuHelpTutorials_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuHelpTutorialsClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Help &gt; Contents to goConverted.mnuHelpContentsClick.
        /// </summary>
        public void mnuHelpContents_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuHelpContentsClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Help &gt; Indicators Systems, the item just above the Manuals submenu.
        /// </summary>
        public void mnuHelpIndicatorsSystems_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuHelpIndicatorsSystemsClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards the first item of the web submenu under Help, which holds four items: this one,
        /// Technical Support, Forum and the club item.
        /// </summary>
        public void mnuHelpVelmeVikHome_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuHelpVelmeVikHomeClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Technical Support, the second item of the web submenu under Help.
        /// </summary>
        public void mnuHelpTechnicalSupport_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuHelpTechnicalSupportClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Forum, the third item of the web submenu under Help.
        /// </summary>
        public void mnuHelpForum_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuHelpForumClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards the club item, the last of the web submenu under Help, to its own method on
        /// goConverted.
        /// </summary>
        public void mnuHelpNirvanaClub_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuHelpNirvanaClubClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }

        /// <summary>
        /// Forwards Help &gt; Registration, the item between the two Help separators, above About.
        /// </summary>
        public void mnuHelpRegistration_Click(object eventSender, EventArgs eventArgs)
        {
            string nativeStackInfo = string.Empty;
            try
            {
                modMain.goConverted.mnuHelpRegistrationClick();
            }
            catch (Exception excep) when (SetProjectErrorFilter(excep) && modOTError.FilterNativeException(modOTError.GetExceptionPointers(), ref nativeStackInfo))
            {
                modOTError.LogError(excep, Information.Err().Number, Information.Err().Description, excep.StackTrace + "\r\n\r\nNATIVE EXCEPTION INFO/STACK:\r\n" + nativeStackInfo, true);
                ProjectData.ClearProjectError();
            }
        }
    }
}
