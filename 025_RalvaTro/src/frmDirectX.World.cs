using System;
using System.Linq;
using System.Windows.Forms;
using VTCore100;

namespace RalvaTro
{
    /// <summary>
    /// The world map in the window: it is drawn in the client area (the MDI area of the main
    /// window), and a right-click selects the sector, group or symbol under the mouse and opens
    /// the sector's or the group's popup menu on it.
    /// </summary>
    public partial class frmDirectX
    {
        protected override void InitializeNSComponents()
        {
            Control oMap = Controls.OfType<MdiClient>().FirstOrDefault() ?? (Control)this;
            (modCore.goUserInterface as CUserInterface)?.Initialize(oMap);
            oMap.MouseUp += Map_MouseUp;
        }

        private void Map_MouseUp(object sender, MouseEventArgs e)
        {
            CWorld oWorld = VTUtility100.modUtilityMain.goWorld as CWorld;
            if (e.Button != MouseButtons.Right || oWorld == null || !oWorld.HitTest(e.X, e.Y))
                return;
            modCore.goUserInterface.Render();
            (oWorld.SelectedGroup != null ? mnuPopupGroup : mnuPopupSector).Show((Control)sender, e.Location);
        }
    }
}
