/*
 * Builds the program's global state in a fixed order (security, globals, transform and
 * user-interface preferences, then a loaded world with one added group), opens the main window and
 * checks it through its single MDI client. It renders the client to a bitmap and tests two pixels,
 * sends a right-click through Control's protected OnMouseUp, and clicks Tools > Options. A timer
 * closes the dialog that the menu click opens.
 */
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using VTCore100;
using Xunit;

namespace RalvaTro.Tests
{
    public class MapTests
    {
        /// <summary>
        /// The map as the start creates it is drawn in the main window's MDI area; a right-click on a
        /// group selects it and opens the group's popup; Tools > Options opens Map Properties.
        /// </summary>
        [Fact]
        public void MainWindowDrawsTheMapOpensItsPopupsAndMapProperties()
        {
            // The file is removed from the program folder before any global or the world is
            // created, so a copy left by an earlier run is not there when they load.
            File.Delete(Path.Combine(VTUtility100.modAppUtils.AppPath, "VelmeVik.otd"));
            VTVotingEngine100.modVotingEngine.goSecurity = new VTVotingEngine100.CSecurity();
            VTUtility100.modUtilityMain.goGlobals = new VTUtility100.CGlobals();
            modCore.goTransform = new CTransform();
            modCore.goTransform.LoadUserPreferences(false);
            modCore.goUserInterface = new CUserInterface();
            modCore.goUserInterface.LoadUserPreferences();
            var oWorld = new CWorld();
            oWorld.Load();
            // The group is added after Load and before UpdateWorld, and kept so that its Bounds
            // can aim the click and the selection can be compared by reference.
            CGroup oGroup = oWorld.Sectors[0].AddGroup("Software");
            VTUtility100.modUtilityMain.goWorld = oWorld;
            oWorld.UpdateWorld(false);
            modMain.goConverted = new CMainController();
            using (var form = new mdiMain())
            using (var oClose = new Timer { Interval = 100 })
            {
                form.Show();
                MdiClient oMap = form.Controls.OfType<MdiClient>().Single();
                using (var oShot = new Bitmap(oMap.Width, oMap.Height))
                {
                    oMap.DrawToBitmap(oShot, new Rectangle(Point.Empty, oMap.Size));
                    // A point 2 px in from the right edge at half height must stay white, while a
                    // point 4 px right of and 20 px below the first sector's top-left corner must
                    // be painted.
                    Assert.Equal(Color.White.ToArgb(), oShot.GetPixel(oMap.Width - 2, oMap.Height / 2).ToArgb());
                    Assert.NotEqual(Color.White.ToArgb(), oShot.GetPixel(oWorld.Sectors[0].Bounds.X + 4, oWorld.Sectors[0].Bounds.Y + 20).ToArgb());
                }

                // OnMouseUp is protected on Control, so reflection raises the mouse-up on the MDI
                // client itself, 2 px inside the group's top-left corner.
                typeof(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(oMap, new object[] { new MouseEventArgs(MouseButtons.Right, 1, oGroup.Bounds.X + 2, oGroup.Bounds.Y + 2, 0) });
                Assert.Same(oGroup, oWorld.SelectedGroup);
                // mnuPopupGroup is a private field declared on frmDirectX, so it is looked up
                // through that type and read from the form.
                var oPopup = (ContextMenuStrip)typeof(frmDirectX).GetField("mnuPopupGroup", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                Assert.True(oPopup.Visible);
                oPopup.Close();

                Form oOpened = null;
                // Each tick looks for a visible frmEditMapProperties, records it and presses its
                // Cancel button; ticks before the dialog appears do nothing.
                oClose.Tick += (s, e) =>
                {
                    Form oDialog = Application.OpenForms.OfType<frmEditMapProperties>().FirstOrDefault(f => f.Visible);
                    if (oDialog == null)
                        return;
                    // Stopping the timer first keeps a later tick from acting on the dialog again.
                    oClose.Stop();
                    oOpened = oDialog;
                    ((Button)oDialog.Controls.Find("cmdCancel", false).Single()).PerformClick();
                };
                oClose.Start();
                form.MainMenuStrip.Items.OfType<ToolStripMenuItem>().Single(i => i.Name == "mnuTools").DropDownItems["mnuToolsOptions"].PerformClick();
                Assert.NotNull(oOpened);
            }
        }
    }
}
