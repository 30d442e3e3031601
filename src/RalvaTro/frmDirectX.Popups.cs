using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using VTCore100;

namespace RalvaTro
{
    /// <summary>
    /// The map's other popup menus: a right-click on the map's colour bar opens the transform
    /// multiplier's menu, one on the playback's control the playback menu, one on the clocks the
    /// leading-indicator menu (the library's clock folders as the items of Add Clocks, each
    /// item's Tag its folder); one on a column header of
    /// the map's grid view opens the columns menu (each item checked while its column shows), one
    /// on a symbol's line the data menu on that symbol (selected on the map too), on its position
    /// (the grid's Position column) the positions' menu. The alert
    /// manager's alerts are listed right of the map; a right-click there opens the alerts' menu on
    /// the alert under the mouse.
    /// </summary>
    public partial class frmDirectX
    {
        /// <summary>The alerts, a line each (its Tag the alert's ID), as the alert manager has them.</summary>
        public ListView AlertsList;
        private readonly Timer moAlertsTimer = new Timer { Interval = 1000 };
        private string msAlertsShown;

        private void InitializeMapPopups(CWorld oWorld)
        {
            oWorld.Grid.Initialize(this);
            oWorld.Grid.View.MouseUp += MapGrid_MouseUp;
            oWorld.Clocks.Initialize();
            mnuPopupLeadingIndicatorAddClock0.Click += mnuPopupLeadingIndicatorAddClock_Click;
            AlertsList = new ListView { Name = "AlertsList", Dock = DockStyle.Right, Width = 300, View = View.Details, FullRowSelect = true, MultiSelect = false, HideSelection = false };
            AlertsList.Columns.Add(DravoNo.modLocalize.TL("Symbol"), 80);
            AlertsList.Columns.Add(DravoNo.modLocalize.TL("Alert"), 120);
            AlertsList.Columns.Add(DravoNo.modLocalize.TL("Status"), 90);
            Controls.Add(AlertsList);
            // The menu bar stays across the whole window, above the alerts' list (the last docked control is laid out first).
            MainMenuStrip?.SendToBack();
            AlertsList.MouseUp += AlertsList_MouseUp;
            moAlertsTimer.Tick += (sender, e) => ShowAlerts();
            moAlertsTimer.Start();
            ShowAlerts();
        }

        /// <summary>Lists the alert manager's alerts as they are now, when they changed (the line selected stays selected).</summary>
        public void ShowAlerts()
        {
            var oManager = VTUtility100.modUtilityMain.goAlertManager as VTBrokerageEngine100.CAlertManager;
            if (oManager == null)
                return;
            var aoLines = oManager.Alerts().Select(a => new ListViewItem(new[] { a.Symbol, a.TypeName, AlertStatus(a) }) { Tag = a.AlertID }).ToList();
            string sShown = string.Join("\n", aoLines.Select(o => o.Tag + "|" + string.Join("|", o.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(i => i.Text))));
            if (sShown == msAlertsShown)
                return;
            msAlertsShown = sShown;
            int? nSelected = SelectedAlertID;
            AlertsList.Items.Clear();
            AlertsList.Items.AddRange(aoLines.ToArray());
            foreach (ListViewItem oLine in aoLines)
                oLine.Selected = (int)oLine.Tag == nSelected;
        }

        private static string AlertStatus(VTBrokerageEngine100.CVTAlert oAlert)
        {
            switch (oAlert.Status)
            {
                case DravoNo.IAlertManager.enuAlertStatus.Alert_Triggered:
                    return DravoNo.modLocalize.TL(oAlert.Acknowledged ? "Acknowledged" : "Fired");
                case DravoNo.IAlertManager.enuAlertStatus.Alert_Expired:
                    return DravoNo.modLocalize.TL("Expired");
                default:
                    return DravoNo.modLocalize.TL("Active");
            }
        }

        /// <summary>The ID of the alert whose line is selected; null when none is.</summary>
        public int? SelectedAlertID
        {
            get { return AlertsList.SelectedItems.Count == 0 ? null : (int)AlertsList.SelectedItems[0].Tag; }
        }

        private void AlertsList_MouseUp(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Right)
                return;
            ListViewItem oLine = AlertsList.GetItemAt(e.X, e.Y);
            foreach (ListViewItem oItem in AlertsList.Items)
                oItem.Selected = oItem == oLine;
            mnuPopupAlertsEdit.Enabled = mnuPopupAlertsDelete.Enabled = oLine != null;
            mnuPopupAlerts.Show(AlertsList, e.Location);
        }

        /// <summary>Opens the popup of the map's control at oAt, if there is one there.</summary>
        private bool ShowMapControlPopup(Control oMap, Point oAt)
        {
            CUserInterface oUI = modCore.goUserInterface as CUserInterface;
            if (oUI == null)
                return false;
            if (oUI.LegendBounds.Contains(oAt))
                mnuPopupTransformMultiplier.Show(oMap, oAt);
            else if (oUI.PlaybackBounds.Contains(oAt))
                mnuPopupPlayback.Show(oMap, oAt);
            else if (oUI.ClocksBounds.Contains(oAt))
                ShowClockPopup(oMap, oAt);
            else
                return false;
            return true;
        }

        /// <summary>
        /// The leading-indicator menu on the clock at oAt (beside the clocks, on none): the items of
        /// a clock apply to a clock, Enable and Silence are checked as it is, Enable or Disable
        /// Geometry Server as it applies; Add Clocks lists the folders of the clocks' library.
        /// </summary>
        private void ShowClockPopup(Control oMap, Point oAt)
        {
            CClocks oClocks = ((CWorld)VTUtility100.modUtilityMain.goWorld).Clocks;
            CUserInterface oUI = (CUserInterface)modCore.goUserInterface;
            oClocks.Selected = oClocks.Items.Where((c, i) => oUI.ClockBounds(i).Contains(oAt)).FirstOrDefault();
            CClock oClock = oClocks.Selected;
            mnuPopupLeadingIndicatorEnable.Enabled = mnuPopupLeadingIndicatorSilence.Enabled = mnuPopupLeadingIndicatorProperties.Enabled = mnuPopupLeadingIndicatorRemoveClock.Enabled = oClock != null;
            mnuPopupLeadingIndicatorEnable.Checked = oClock != null && oClock.Enabled;
            mnuPopupLeadingIndicatorSilence.Checked = oClock != null && oClock.Silenced;
            mnuPopupLeadingIndicatorEnableGeometryServer.Enabled = !oClocks.GeometryServer;
            mnuPopupLeadingIndicatorDisableGeometryServer.Enabled = oClocks.GeometryServer;
            while (mnuPopupLeadingIndicatorAddClocks.DropDownItems.Count > 1)
                mnuPopupLeadingIndicatorAddClocks.DropDownItems.RemoveAt(1);
            var asFolders = CClocks.LibraryFolders();
            mnuPopupLeadingIndicatorAddClocks.Enabled = asFolders.Count > 0;
            for (int i = 0; i < asFolders.Count; i++)
            {
                ToolStripMenuItem oItem = i == 0 ? mnuPopupLeadingIndicatorAddClock0 : new ToolStripMenuItem();
                oItem.Name = "mnuPopupLeadingIndicatorAddClock" + i;
                oItem.Text = System.IO.Path.GetFileName(asFolders[i]);
                oItem.Tag = asFolders[i];
                if (i > 0)
                {
                    oItem.Click += mnuPopupLeadingIndicatorAddClock_Click;
                    mnuPopupLeadingIndicatorAddClocks.DropDownItems.Add(oItem);
                }
            }
            mnuPopupLeadingIndicator.Show(oMap, oAt);
        }

        private void MapGrid_MouseUp(object sender, MouseEventArgs e)
        {
            CWorld oWorld = VTUtility100.modUtilityMain.goWorld as CWorld;
            DataGridView oView = (DataGridView)sender;
            DataGridView.HitTestInfo oHit = oView.HitTest(e.X, e.Y);
            if (e.Button != MouseButtons.Right || oWorld == null || oHit.ColumnIndex < 0)
                return;
            if (oHit.Type == DataGridViewHitTestType.ColumnHeader)
            {
                string sKey = oView.Columns[oHit.ColumnIndex].Name;
                oWorld.Grid.RightClickedColumn = CMapGrid.Columns.Contains(sKey) ? sKey : null;
                mnuPopupColumnsRemove.Enabled = oWorld.Grid.RightClickedColumn != null;
                foreach (ToolStripMenuItem oItem in mnuPopupColumns.Items.OfType<ToolStripMenuItem>().Where(i => i != mnuPopupColumnsRemove))
                    oItem.Checked = oWorld.Grid.IsShown(oItem.Name.Replace("mnuPopupColumns", "").Replace("ToolStripMenuItem", ""));
                mnuPopupColumns.Show(oView, e.Location);
            }
            else if (oHit.Type == DataGridViewHitTestType.Cell)
            {
                oView.CurrentCell = oView.Rows[oHit.RowIndex].Cells[0];
                string sSymbol = (string)oView.CurrentCell.Value;
                oWorld.FindSymbol(sSymbol);
                if (oView.Columns[oHit.ColumnIndex].Name == "Position" && CWorld.Position(sSymbol) != null)
                {
                    mnuPopupPositions.Show(oView, e.Location);
                    return;
                }
                mnuPopupReload.Enabled = oWorld.SelectedSymbol != null;
                mnuPopupData.Show(oView, e.Location);
            }
        }
    }
}
