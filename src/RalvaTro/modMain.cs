using System;
using System.IO;
using System.Windows.Forms;
using DravoNo;
using VTUtility100;

namespace RalvaTro
{
    /// <summary>The program's start, and the controller that the main window's menus call.</summary>
    public static class modMain
    {
        public static CMainController goConverted;

        [STAThread]
        static void Main()
        {
            modOTError.InitError(modAppUtils.AppPath, modGlobalConstants.PRODUCT_NAME + ".log");
            // Plug-ins are created by ProgId ("Assembly.Class"): the assembly is the ProgId's first part.
            DravoNo.modMain.gdelCreatePlottable = sProgId => (CPlottableBase)Activator.CreateInstance(sProgId.Substring(0, sProgId.IndexOf('.')), sProgId).Unwrap();
            DravoNo.modMain.goMouse = new CBusy();
            DravoNo.modMain.goProcess = new VTCore100.CProcessStatus();
            VTUtility100.modUtilityMain.goGlobals = new CGlobals();
            // The program's settings (VelmeVik.otd beside it), which its parts read and write through goGlobals.goIni.
            VTUtility100.modUtilityMain.goGlobals.goIni = new CIni(Path.Combine(modAppUtils.AppPath, "VelmeVik.otd"));
            // The main window trades and charts live: the program runs in real-time mode.
            VTUtility100.modUtilityMain.goGlobals.Mode = enuMode.REAL_MODE;
            // The licence and entitlement broker: nothing in the program answers its requests, so every Authorized… reads False.
            VTVotingEngine100.modVotingEngine.goSecurity = new VTVotingEngine100.CSecurity();
            VTVotingEngine100.modVotingEngine.goSecurity.Path = Path.Combine(modAppUtils.AppPath, modGlobalConstants.LICENSE_FILE);
            VTVotingEngine100.modVotingEngine.goSecurity.Initialize();
            // The data services, one of each: the feed's data folder is a setting of VelmeVik.otd.
            CIni oIni = VTUtility100.modUtilityMain.goGlobals.goIni;
            VTProcess100.modMain.goDataServer = new VTProcess100.CDataServer(VTProcess100.CDataServer.DataFolderSetting(oIni));
            // The utility object that plug-ins and the engines receive, for the profile that the settings name.
            VTUtility100.modUtilityMain.goOTUtility = new VTCore100.CCoreLib(oIni.LoadString("Profile", "Name", "Default"));
            DravoNo.modMain.goIDataServer = VTProcess100.modMain.goDataServer;
            VTProcess100.modMain.goSymbolMgr = new VTProcess100.CSymbolMgr();
            VTProcess100.modMain.goDPMgr = new VTProcess100.CDPMgr(VTProcess100.modMain.goDataServer, VTProcess100.modMain.goSymbolMgr);
            VTPatternEngine100.modMain.goPatternMgr = new VTPatternEngine100.CPatternManager();
            VTProcess100.modMain.goAnalyzeServer = new VTProcess100.CAnalyzeServer(VTProcess100.modMain.goDataServer, VTPatternEngine100.modMain.goPatternMgr);
            VTProcess100.modMain.goAnalyzeServer.ProfileName = VTUtility100.modUtilityMain.goOTUtility.ProfileName;
            // The strategies are those of the analysis server's vote lines; the alerts fire on what it and the data server find.
            VTUtility100.modUtilityMain.goVote = VTProcess100.modMain.goAnalyzeServer;
            VTUtility100.modUtilityMain.goOTProcessCallback = new VTCore100.CProcessCallback();
            VTUtility100.modUtilityMain.goAlertManager = new VTBrokerageEngine100.CAlertManager(VTUtility100.modUtilityMain.goOTUtility, VTProcess100.modMain.goDataServer, VTProcess100.modMain.goAnalyzeServer);
            // The data library (MivoLor): the vendor's downloads over the feed's files, its own data under Database, option data and symbol lists.
            string sDatabase = Path.Combine(modAppUtils.AppPath, "Database");
            VTUtility100.modUtilityMain.goOmniDataDownload = new OmniDataDownload.COmniDataDownload(VTProcess100.modMain.goDataServer.DataFolder);
            var oBatchDownload = new MivoLor.CBatchDownload();
            oBatchDownload.Initialize(sDatabase, "", "", false);
            VTUtility100.modUtilityMain.goOmniDataBatchDownload = oBatchDownload;
            VTUtility100.modUtilityMain.goGlobals.goLSNSData = new MivoLor.CLSNSData();
            MivoLor.modNSDataMain.goSecurity = VTVotingEngine100.modVotingEngine.goSecurity;
            MivoLor.modNSDataMain.goDPMgr = VTProcess100.modMain.goDPMgr;
            VTUtility100.modUtilityMain.goOptionsDataTracing = new CTracing("OptionsData");
            var oOptionsData = new MivoLor.COptionsDataManager();
            oOptionsData.Initialize(sDatabase);
            VTUtility100.modUtilityMain.goOptionsDataManager = oOptionsData;
            MivoLor.modNSDataMain.goSymbolListManager = new MivoLor.CSymbolListManager();
            MivoLor.modNSDataMain.goTechnicalScans = new MivoLor.CTechnicalScans(VTProcess100.modMain.goDPMgr);
            MivoLor.modNSDataMain.goFundamentalScans = new MivoLor.CFundamentalScans();
            VTUtility100.modUtilityMain.goMarketScans = new MivoLor.CMarketScansManager();
            // Publishing to the Elite Trader server is on when the common settings (Nirvana.INI, [OmniVest] Publisher=1) say so.
            VTUtility100.modUtilityMain.goGlobals.OmniVestPublisher = CIni.LoadStringFromIni(Path.Combine(new CUtility().GetDirectoryCommonApplicationData(), "Nirvana.INI"), "OmniVest", "Publisher", "0") == "1";
            // The brokerage: the paper broker and the trade plan manager that runs its plans on the data and analysis services.
            VTTradePlanEngine100.modTradePlanEngine.goSecurity = VTVotingEngine100.modVotingEngine.goSecurity;
            var oBrokerManager = new VTBrokerageEngine100.CBrokerManager(VTProcess100.modMain.goDPMgr, VTProcess100.modMain.goAnalyzeServer, VTUtility100.modUtilityMain.goOTUtility);
            VTUtility100.modUtilityMain.goBrokerManager = oBrokerManager;
            oBrokerManager.Initialize(null, VTProcess100.modMain.goDPMgr, null, null, null, null, null, null, VTUtility100.modUtilityMain.goOTUtility.CustNum);
            // The world map: its colours, its look and its sectors as saved, drawn by the main window.
            VTCore100.modCore.goTransform = new VTCore100.CTransform();
            VTCore100.modCore.goTransform.LoadUserPreferences(VTVotingEngine100.modVotingEngine.goSecurity.AuthorizedRT());
            VTCore100.modCore.goUserInterface = new VTCore100.CUserInterface();
            VTCore100.modCore.goUserInterface.LoadUserPreferences();
            int[] anColors = null;
            VTCore100.modCore.goTransform.CalculateContinuousColorBar(true, ref anColors);
            VTCore100.modCore.goUserInterface.SetTranslateColors(anColors);
            var oWorld = new VTCore100.CWorld();
            oWorld.Load();
            VTUtility100.modUtilityMain.goWorld = oWorld;
            oWorld.UpdateWorld(false);
            goConverted = new CMainController();
            mdiMain oMain = new mdiMain();
            VTUtility100.modUtilityMain.goMainWindow = new VTCore100.CWindowInfo(oMain);
            Application.Run(oMain);
            oOptionsData.Terminate();
            oBatchDownload.Terminate();
            oBrokerManager.Shutdown();
        }
    }
}
