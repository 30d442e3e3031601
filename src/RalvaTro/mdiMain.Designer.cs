using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace RalvaTro
{
    public partial class mdiMain : frmDirectX, mdiMain._mdiMain, DravoNo.INSMouseForm, DravoNo.IVTMDIMainUI, DravoNo.IVTEXE
    {
        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuViewList
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuViewList; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuViewList_Click);
                if (_mnuViewList != null)
                    _mnuViewList.Click -= handler;
                _mnuViewList = value;
                if (_mnuViewList != null)
                    _mnuViewList.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuViewList2
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuViewList2; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuViewList2_Click);
                if (_mnuViewList2 != null)
                    _mnuViewList2.Click -= handler;
                _mnuViewList2 = value;
                if (_mnuViewList2 != null)
                    _mnuViewList2.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuViewBrokerage
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuViewBrokerage; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuViewBrokerage_Click);
                if (_mnuViewBrokerage != null)
                    _mnuViewBrokerage.Click -= handler;
                _mnuViewBrokerage = value;
                if (_mnuViewBrokerage != null)
                    _mnuViewBrokerage.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuViewQuickTrade
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuViewQuickTrade; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuViewQuickTrade_Click);
                if (_mnuViewQuickTrade != null)
                    _mnuViewQuickTrade.Click -= handler;
                _mnuViewQuickTrade = value;
                if (_mnuViewQuickTrade != null)
                    _mnuViewQuickTrade.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuViewPositions
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuViewPositions; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuViewPositions_Click);
                if (_mnuViewPositions != null)
                    _mnuViewPositions.Click -= handler;
                _mnuViewPositions = value;
                if (_mnuViewPositions != null)
                    _mnuViewPositions.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuViewFulcrumManager
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuViewFulcrumManager; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuViewFulcrumManager_Click);
                if (_mnuViewFulcrumManager != null)
                    _mnuViewFulcrumManager.Click -= handler;
                _mnuViewFulcrumManager = value;
                if (_mnuViewFulcrumManager != null)
                    _mnuViewFulcrumManager.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripSeparator mnuViewSeparator
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuViewSeparator; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mnuViewSeparator = value;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuViewPlaybackFeature
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuViewPlaybackFeature; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuViewPlaybackFeature_Click);
                if (_mnuViewPlaybackFeature != null)
                    _mnuViewPlaybackFeature.Click -= handler;
                _mnuViewPlaybackFeature = value;
                if (_mnuViewPlaybackFeature != null)
                    _mnuViewPlaybackFeature.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuViewPatternsFeature
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuViewPatternsFeature; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuViewPatternsFeature_Click);
                if (_mnuViewPatternsFeature != null)
                    _mnuViewPatternsFeature.Click -= handler;
                _mnuViewPatternsFeature = value;
                if (_mnuViewPatternsFeature != null)
                    _mnuViewPatternsFeature.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuView
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuView; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mnuView = value;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuToolsInitializeDatafeed
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuToolsInitializeDatafeed; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuToolsInitializeDatafeed_Click);
                if (_mnuToolsInitializeDatafeed != null)
                    _mnuToolsInitializeDatafeed.Click -= handler;
                _mnuToolsInitializeDatafeed = value;
                if (_mnuToolsInitializeDatafeed != null)
                    _mnuToolsInitializeDatafeed.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuToolsDisconnect
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuToolsDisconnect; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuToolsDisconnect_Click);
                if (_mnuToolsDisconnect != null)
                    _mnuToolsDisconnect.Click -= handler;
                _mnuToolsDisconnect = value;
                if (_mnuToolsDisconnect != null)
                    _mnuToolsDisconnect.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripSeparator mnuToolsSeparator1
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuToolsSeparator1; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mnuToolsSeparator1 = value;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuToolsEnableGeometryServer
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuToolsEnableGeometryServer; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuToolsEnableGeometryServer_Click);
                if (_mnuToolsEnableGeometryServer != null)
                    _mnuToolsEnableGeometryServer.Click -= handler;
                _mnuToolsEnableGeometryServer = value;
                if (_mnuToolsEnableGeometryServer != null)
                    _mnuToolsEnableGeometryServer.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuToolsDisableGeometryServer
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuToolsDisableGeometryServer; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuToolsDisableGeometryServer_Click);
                if (_mnuToolsDisableGeometryServer != null)
                    _mnuToolsDisableGeometryServer.Click -= handler;
                _mnuToolsDisableGeometryServer = value;
                if (_mnuToolsDisableGeometryServer != null)
                    _mnuToolsDisableGeometryServer.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripSeparator mnuToolsSeparator2
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuToolsSeparator2; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mnuToolsSeparator2 = value;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuEditBackupGroupsLocation
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuEditBackupGroupsLocation; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuEditBackupGroupsLocation_Click);
                if (_mnuEditBackupGroupsLocation != null)
                    _mnuEditBackupGroupsLocation.Click -= handler;
                _mnuEditBackupGroupsLocation = value;
                if (_mnuEditBackupGroupsLocation != null)
                    _mnuEditBackupGroupsLocation.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuEditRestoreGroupsLocation
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuEditRestoreGroupsLocation; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuEditRestoreGroupsLocation_Click);
                if (_mnuEditRestoreGroupsLocation != null)
                    _mnuEditRestoreGroupsLocation.Click -= handler;
                _mnuEditRestoreGroupsLocation = value;
                if (_mnuEditRestoreGroupsLocation != null)
                    _mnuEditRestoreGroupsLocation.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripSeparator mnuToolsSeparator21
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuToolsSeparator21; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mnuToolsSeparator21 = value;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuEditResetGroupsLocation
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuEditResetGroupsLocation; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuEditResetGroupsLocation_Click);
                if (_mnuEditResetGroupsLocation != null)
                    _mnuEditResetGroupsLocation.Click -= handler;
                _mnuEditResetGroupsLocation = value;
                if (_mnuEditResetGroupsLocation != null)
                    _mnuEditResetGroupsLocation.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuViewReset
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuViewReset; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuViewReset_Click);
                if (_mnuViewReset != null)
                    _mnuViewReset.Click -= handler;
                _mnuViewReset = value;
                if (_mnuViewReset != null)
                    _mnuViewReset.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripSeparator mnuToolsSeparator3
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuToolsSeparator3; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mnuToolsSeparator3 = value;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuViewCheckSpeed
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuViewCheckSpeed; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuViewCheckSpeed_Click);
                if (_mnuViewCheckSpeed != null)
                    _mnuViewCheckSpeed.Click -= handler;
                _mnuViewCheckSpeed = value;
                if (_mnuViewCheckSpeed != null)
                    _mnuViewCheckSpeed.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuToolsImportPriorSettings
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuToolsImportPriorSettings; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuToolsImportPriorSettings_Click);
                if (_mnuToolsImportPriorSettings != null)
                    _mnuToolsImportPriorSettings.Click -= handler;
                _mnuToolsImportPriorSettings = value;
                if (_mnuToolsImportPriorSettings != null)
                    _mnuToolsImportPriorSettings.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuToolsOptions
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuToolsOptions; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuToolsOptions_Click);
                if (_mnuToolsOptions != null)
                    _mnuToolsOptions.Click -= handler;
                _mnuToolsOptions = value;
                if (_mnuToolsOptions != null)
                    _mnuToolsOptions.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuTools
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuTools; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuTools_Click);
                if (_mnuTools != null)
                    _mnuTools.Click -= handler;
                _mnuTools = value;
                if (_mnuTools != null)
                    _mnuTools.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuHelpTutorials
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpTutorials; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuHelpTutorials_Click);
                if (_mnuHelpTutorials != null)
                    _mnuHelpTutorials.Click -= handler;
                _mnuHelpTutorials = value;
                if (_mnuHelpTutorials != null)
                    _mnuHelpTutorials.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuHelpContents
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpContents; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuHelpContents_Click);
                if (_mnuHelpContents != null)
                    _mnuHelpContents.Click -= handler;
                _mnuHelpContents = value;
                if (_mnuHelpContents != null)
                    _mnuHelpContents.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuHelpIndicatorsSystems
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpIndicatorsSystems; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuHelpIndicatorsSystems_Click);
                if (_mnuHelpIndicatorsSystems != null)
                    _mnuHelpIndicatorsSystems.Click -= handler;
                _mnuHelpIndicatorsSystems = value;
                if (_mnuHelpIndicatorsSystems != null)
                    _mnuHelpIndicatorsSystems.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuHelpManual0
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpManual0; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mnuHelpManual0 = value;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuHelpManuals
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpManuals; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mnuHelpManuals = value;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuHelpVelmeVikHome
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpVelmeVikHome; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuHelpVelmeVikHome_Click);
                if (_mnuHelpVelmeVikHome != null)
                    _mnuHelpVelmeVikHome.Click -= handler;
                _mnuHelpVelmeVikHome = value;
                if (_mnuHelpVelmeVikHome != null)
                    _mnuHelpVelmeVikHome.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuHelpTechnicalSupport
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpTechnicalSupport; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuHelpTechnicalSupport_Click);
                if (_mnuHelpTechnicalSupport != null)
                    _mnuHelpTechnicalSupport.Click -= handler;
                _mnuHelpTechnicalSupport = value;
                if (_mnuHelpTechnicalSupport != null)
                    _mnuHelpTechnicalSupport.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuHelpForum
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpForum; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuHelpForum_Click);
                if (_mnuHelpForum != null)
                    _mnuHelpForum.Click -= handler;
                _mnuHelpForum = value;
                if (_mnuHelpForum != null)
                    _mnuHelpForum.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuHelpNirvanaClub
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpNirvanaClub; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuHelpNirvanaClub_Click);
                if (_mnuHelpNirvanaClub != null)
                    _mnuHelpNirvanaClub.Click -= handler;
                _mnuHelpNirvanaClub = value;
                if (_mnuHelpNirvanaClub != null)
                    _mnuHelpNirvanaClub.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuHelpNirvanaOnTheWeb
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpNirvanaOnTheWeb; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mnuHelpNirvanaOnTheWeb = value;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripSeparator mnuHelpSeparator2
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpSeparator2; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mnuHelpSeparator2 = value;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuHelpRegistration
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpRegistration; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuHelpRegistration_Click);
                if (_mnuHelpRegistration != null)
                    _mnuHelpRegistration.Click -= handler;
                _mnuHelpRegistration = value;
                if (_mnuHelpRegistration != null)
                    _mnuHelpRegistration.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripSeparator mnuHelpSeparator1
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpSeparator1; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mnuHelpSeparator1 = value;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuHelpAbout
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelpAbout; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuHelpAbout_Click);
                if (_mnuHelpAbout != null)
                    _mnuHelpAbout.Click -= handler;
                _mnuHelpAbout = value;
                if (_mnuHelpAbout != null)
                    _mnuHelpAbout.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuHelp
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuHelp; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mnuHelp = value;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuTestAllShortRun
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuTestAllShortRun; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuTestAllShortRun_Click);
                if (_mnuTestAllShortRun != null)
                    _mnuTestAllShortRun.Click -= handler;
                _mnuTestAllShortRun = value;
                if (_mnuTestAllShortRun != null)
                    _mnuTestAllShortRun.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuTestAllFullRun
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuTestAllFullRun; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuTestAllFullRun_Click);
                if (_mnuTestAllFullRun != null)
                    _mnuTestAllFullRun.Click -= handler;
                _mnuTestAllFullRun = value;
                if (_mnuTestAllFullRun != null)
                    _mnuTestAllFullRun.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuTestLocaleSetToInternational
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuTestLocaleSetToInternational; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuTestLocaleSetToInternational_Click);
                if (_mnuTestLocaleSetToInternational != null)
                    _mnuTestLocaleSetToInternational.Click -= handler;
                _mnuTestLocaleSetToInternational = value;
                if (_mnuTestLocaleSetToInternational != null)
                    _mnuTestLocaleSetToInternational.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripMenuItem mnuTestLocaleResetToEnglish
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuTestLocaleResetToEnglish; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                var handler = new global::System.EventHandler(mnuTestLocaleResetToEnglish_Click);
                if (_mnuTestLocaleResetToEnglish != null)
                    _mnuTestLocaleResetToEnglish.Click -= handler;
                _mnuTestLocaleResetToEnglish = value;
                if (_mnuTestLocaleResetToEnglish != null)
                    _mnuTestLocaleResetToEnglish.Click += handler;
            }
        }

        public virtual global::System.Windows.Forms.ToolStripSeparator mnuTestSeparator
        {
            [global::System.Diagnostics.DebuggerNonUserCode()]
            get { return _mnuTestSeparator; }
            [global::System.Diagnostics.DebuggerNonUserCode()]
            [global::System.Runtime.CompilerServices.MethodImpl(global::System.Runtime.CompilerServices.MethodImplOptions.Synchronized)]
            set
            {
                _mnuTestSeparator = value;
            }
        }
    }
}
