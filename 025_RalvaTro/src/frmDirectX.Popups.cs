using System.Linq;
using System.Windows.Forms;
using VTCore100;

namespace RalvaTro
{
    /// <summary>
    /// The map's other popup menus: a right-click on a column header of the map's grid view opens
    /// the columns menu (each item checked while its column shows), one on a symbol's line opens
    /// the data menu on that symbol (selected on the map too).
    /// </summary>
    public partial class frmDirectX
    {
        private void InitializeMapPopups(CWorld oWorld)
        {
            oWorld.Grid.Initialize(this);
            oWorld.Grid.View.MouseUp += MapGrid_MouseUp;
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
                oWorld.FindSymbol((string)oView.CurrentCell.Value);
                mnuPopupReload.Enabled = oWorld.SelectedSymbol != null;
                mnuPopupData.Show(oView, e.Location);
            }
        }
    }
}
