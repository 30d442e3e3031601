using System;
using System.Linq;
using System.Windows.Forms;
using VTCore100;

namespace RalvaTro
{
    /// <summary>
    /// The world map in the window: it is drawn in the client area (the MDI area of the main
    /// window), and a right-click selects the sector, group or symbol under the mouse and opens
    /// the sector's or the group's popup menu on it; on the chart book it selects the page under
    /// the mouse and opens the chart book's popup menu. The current page's charts open in the
    /// window, and the book is kept when the window closes.
    /// </summary>
    public partial class frmDirectX
    {
        protected override void InitializeNSComponents()
        {
            Control oMap = Controls.OfType<MdiClient>().FirstOrDefault() ?? (Control)this;
            (modCore.goUserInterface as CUserInterface)?.Initialize(oMap);
            oMap.MouseUp += Map_MouseUp;
            CWorld oWorld = VTUtility100.modUtilityMain.goWorld as CWorld;
            if (oWorld == null)
                return;
            oWorld.Book.Initialize(this);
            InitializeMapPopups(oWorld);
            FormClosed += (sender, e) => oWorld.Book.Save();
        }

        private void Map_MouseUp(object sender, MouseEventArgs e)
        {
            CWorld oWorld = VTUtility100.modUtilityMain.goWorld as CWorld;
            if (e.Button != MouseButtons.Right || oWorld == null)
                return;
            if (ShowMapControlPopup((Control)sender, e.Location))
                return;
            if (oWorld.Book.HitTest(e.X, e.Y))
            {
                // Add puts a chart of the symbol right-clicked last on the map on the current page.
                mnuPopupChartBookAdd.Enabled = oWorld.SelectedSymbol != null;
                mnuPopupChartBookCopyLayout.Enabled = mnuPopupChartBookRename.Enabled = mnuPopupChartBookPrint.Enabled = mnuPopupChartBookDelete.Enabled = oWorld.Book.CurrentPage != null;
                mnuPopupChartBook.Show((Control)sender, e.Location);
                return;
            }
            if (!oWorld.HitTest(e.X, e.Y))
                return;
            modCore.goUserInterface.Render();
            (oWorld.SelectedGroup != null ? mnuPopupGroup : mnuPopupSector).Show((Control)sender, e.Location);
        }
    }
}
