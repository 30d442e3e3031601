using Microsoft.VisualBasic;
using System.Windows.Forms;
using DravoNo;

namespace RalvaTro
{
    /// <summary>
    /// The controller behind the main window (modMain.goConverted): the menu code of the main
    /// window, kept under its menu handler names. mdiMain and frmDirectX forward every menu click to
    /// the member of the same name, and the member does the job. Each job belongs to the part that
    /// does it (data feed, alerts, positions, chart books, clocks, playback, the tests, ...) and is
    /// joined here as that part comes into the build; until then the member does nothing.
    /// </summary>
    public class CMainController
    {
        // Main menu: View
        public void mnuViewListClick()
        {
        }

        public void mnuViewList2Click()
        {
        }

        public void mnuViewBrokerageClick()
        {
        }

        public void mnuViewQuickTradeClick()
        {
        }

        public void mnuViewPositionsClick()
        {
        }

        public void mnuViewFulcrumManagerClick()
        {
        }

        public void mnuViewPlaybackFeatureClick()
        {
        }

        public void mnuViewPatternsFeatureClick()
        {
        }

        public void mnuViewResetClick()
        {
        }

        public void mnuViewCheckSpeedClick()
        {
        }

        // Main menu: Tools (the data feed, the geometry server, the map's group layout, settings)
        public void mnuToolsClick()
        {
            UpdateDatafeedItems();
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

        public void mnuToolsEnableGeometryServerClick()
        {
        }

        public void mnuToolsDisableGeometryServerClick()
        {
        }

        public void mnuToolsImportPriorSettingsClick()
        {
        }

        /// <summary>Tools &gt; Options: the Map Properties dialog, on the live map.</summary>
        public void mnuToolsOptionsClick()
        {
            using (var oForm = new VTCore100.frmEditMapProperties())
                oForm.ShowDialog();
        }

        public void mnuEditBackupGroupsLocationClick()
        {
        }

        public void mnuEditRestoreGroupsLocationClick()
        {
        }

        public void mnuEditResetGroupsLocationClick()
        {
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

        public void mnuHelpTutorialsClick()
        {
        }

        public void mnuHelpContentsClick()
        {
        }

        public void mnuHelpIndicatorsSystemsClick()
        {
        }

        public void mnuHelpVelmeVikHomeClick()
        {
        }

        public void mnuHelpTechnicalSupportClick()
        {
        }

        public void mnuHelpForumClick()
        {
        }

        public void mnuHelpNirvanaClubClick()
        {
        }

        public void mnuHelpRegistrationClick()
        {
        }

        // Main menu: Test, the diagnostic suite
        public void mnuTestAlertsClick()
        {
        }

        public void mnuTestAllFullRunClick()
        {
        }

        public void mnuTestAllShortRunClick()
        {
        }

        public void mnuTestChartBookClick()
        {
        }

        public void mnuTestChartingClick()
        {
        }

        public void mnuTestDataFeedsClick()
        {
        }

        public void mnuTestEditListClick()
        {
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
        }

        public void mnuTestErrorHandlingLoadSaveUnsolvedClick()
        {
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
        }

        public void mnuTestErrorHandlingReportingEngineUnsolvedClick()
        {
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
        }

        public void mnuTestFileMenusClick()
        {
        }

        public void mnuTestFullTestClick()
        {
        }

        public void mnuTestLocaleResetToEnglishClick()
        {
        }

        public void mnuTestLocaleSetToInternationalClick()
        {
        }

        public void mnuTestProfilesClick()
        {
        }

        public void mnuTestSizingClick()
        {
        }

        public void mnuTestSmokeClick()
        {
        }

        public void mnuTestTBOsClick()
        {
        }

        // Map popup: playback and lab mode
        public void mnuPopupPlaybackBookmarksClick()
        {
        }

        public void mnuPopupPlaybackLabmodeClick()
        {
        }

        public void mnuPopupPlaybackPauseClick()
        {
        }

        public void mnuPopupPlaybackPlayClick()
        {
        }

        public void mnuPopupPlaybackPropertiesClick()
        {
        }

        public void mnuPopupPlaybackStopClick()
        {
        }

        public void mnuPopupPlaybackOpening()
        {
        }

        // Map popup: leading-indicator clocks
        public void mnuPopupLeadingIndicatorAddClockClick(string sFolderPath)
        {
        }

        public void mnuPopupLeadingIndicatorDisableGeometryServerClick()
        {
        }

        public void mnuPopupLeadingIndicatorEnableAllClick()
        {
        }

        public void mnuPopupLeadingIndicatorEnableClick()
        {
        }

        public void mnuPopupLeadingIndicatorEnableGeometryServerClick()
        {
        }

        public void mnuPopupLeadingIndicatorNewClockClick()
        {
        }

        public void mnuPopupLeadingIndicatorPropertiesClick()
        {
        }

        public void mnuPopupLeadingIndicatorRemoveClockClick()
        {
        }

        public void mnuPopupLeadingIndicatorSilenceAllClick()
        {
        }

        public void mnuPopupLeadingIndicatorSilenceClick()
        {
        }

        // Map popup: transform multiplier
        public void mnuPopupTransformMultiplierOpening()
        {
        }

        public void mnuPopupEditTransformMultiplierClick()
        {
        }

        // Map popup: positions
        public void mnuPopupPositionsClosePositionClick()
        {
        }

        public void mnuPopupPositionsPropertiesClick()
        {
        }

        // Map popup: chart book
        public void mnuPopupChartBookAddClick()
        {
        }

        public void mnuPopupChartBookCopyLayoutClick()
        {
        }

        public void mnuPopupChartBookDeleteClick()
        {
        }

        public void mnuPopupChartBookNewPageClick()
        {
        }

        public void mnuPopupChartBookPrintClick()
        {
        }

        public void mnuPopupChartBookRenameClick()
        {
        }

        // Map popup: alerts
        public void mnuPopupAddAlertClick(bool bFL)
        {
        }

        public void mnuPopupAlertsDeleteAllAcknowledgedClick()
        {
        }

        public void mnuPopupAlertsDeleteAllClick()
        {
        }

        public void mnuPopupAlertsDeleteAllFiredClick()
        {
        }

        public void mnuPopupAlertsDeleteAllUnacknowledgedClick()
        {
        }

        public void mnuPopupAlertsDeleteAllWatchlistItemsClick()
        {
        }

        public void mnuPopupAlertsDeleteClick()
        {
        }

        public void mnuPopupAlertsEditClick()
        {
        }

        // Map popup: data
        public void mnuPopupLoadAllDataClick()
        {
        }

        public void mnuPopupReloadAllDataClick()
        {
        }

        public void mnuPopupReloadClick()
        {
        }

        // Grid popup: columns
        public void mnuPopupColumnsATRClick()
        {
        }

        public void mnuPopupColumnsAboveClick()
        {
        }

        public void mnuPopupColumnsAdvClick()
        {
        }

        public void mnuPopupColumnsBTAPRClick()
        {
        }

        public void mnuPopupColumnsBTHRClick()
        {
        }

        public void mnuPopupColumnsBTNLClick()
        {
        }

        public void mnuPopupColumnsBTNSClick()
        {
        }

        public void mnuPopupColumnsBTNTClick()
        {
        }

        public void mnuPopupColumnsBTProfClick()
        {
        }

        public void mnuPopupColumnsBarsClick()
        {
        }

        public void mnuPopupColumnsBelowClick()
        {
        }

        public void mnuPopupColumnsBodyClick()
        {
        }

        public void mnuPopupColumnsCloseClick()
        {
        }

        public void mnuPopupColumnsCompClick()
        {
        }

        public void mnuPopupColumnsExchangeClick()
        {
        }

        public void mnuPopupColumnsFTAPRClick()
        {
        }

        public void mnuPopupColumnsFTHRClick()
        {
        }

        public void mnuPopupColumnsFTNLClick()
        {
        }

        public void mnuPopupColumnsFTNSClick()
        {
        }

        public void mnuPopupColumnsFTNTClick()
        {
        }

        public void mnuPopupColumnsFTProfClick()
        {
        }

        public void mnuPopupColumnsHighClick()
        {
        }

        public void mnuPopupColumnsIndicatorClick()
        {
        }

        public void mnuPopupColumnsLTime1Click(string sCaption)
        {
        }

        public void mnuPopupColumnsLTime2Click(string sCaption)
        {
        }

        public void mnuPopupColumnsLTime3Click(string sCaption)
        {
        }

        public void mnuPopupColumnsLTime4Click(string sCaption)
        {
        }

        public void mnuPopupColumnsLTime5Click(string sCaption)
        {
        }

        public void mnuPopupColumnsLTime6Click(string sCaption)
        {
        }

        public void mnuPopupColumnsLTime7Click(string sCaption)
        {
        }

        public void mnuPopupColumnsLastPriceClick()
        {
        }

        public void mnuPopupColumnsLowClick()
        {
        }

        public void mnuPopupColumnsNameClick()
        {
        }

        public void mnuPopupColumnsOpenClick()
        {
        }

        public void mnuPopupColumnsPatternClick()
        {
        }

        public void mnuPopupColumnsPatternNameClick()
        {
        }

        public void mnuPopupColumnsPositionClick()
        {
        }

        public void mnuPopupColumnsRemoveClick()
        {
        }

        public void mnuPopupColumnsRoofClick()
        {
        }

        public void mnuPopupColumnsSTime1Click(string sCaption)
        {
        }

        public void mnuPopupColumnsSTime2Click(string sCaption)
        {
        }

        public void mnuPopupColumnsSTime3Click(string sCaption)
        {
        }

        public void mnuPopupColumnsSTime4Click(string sCaption)
        {
        }

        public void mnuPopupColumnsSTime5Click(string sCaption)
        {
        }

        public void mnuPopupColumnsSTime6Click(string sCaption)
        {
        }

        public void mnuPopupColumnsSTime7Click(string sCaption)
        {
        }

        public void mnuPopupColumnsSetupClick()
        {
        }

        public void mnuPopupColumnsStrategyNameClick()
        {
        }

        public void mnuPopupColumnsVolumeClick()
        {
        }

        // Map popup: sectors, groups and symbols
        public void mnuPopupAddCorrelatedGroupClick()
        {
        }

        public void mnuPopupAddGroupClick()
        {
        }

        public void mnuPopupAddMarketScanGroupClick()
        {
        }

        public void mnuPopupAddToWatchListClick()
        {
        }

        public void mnuPopupAddoptionGroupClick()
        {
        }

        public void mnuPopupCloseBasketPositionsClick()
        {
        }

        public void mnuPopupDeleteSectorClick()
        {
        }

        public void mnuPopupFindSymbolClick()
        {
        }

        public void mnuPopupRenameGroupClick()
        {
        }

        public void mnuPopupRenameSectorClick()
        {
        }

        public void mnuPopupShowDataSourceClick()
        {
        }

        public void mnuPopupTradeBasketClick()
        {
        }

        public void mnuPopupViewOptionChainClick()
        {
        }

        public void mnuRemoveGroupOrSymbolClick()
        {
        }
    }
}
