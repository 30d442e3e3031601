/*
 * Drives the main window's Tools menu against a data server over a fresh temporary folder,
 * checking that the server's connected state and the two items' enabled states change together on
 * each click.
 */
using System;
using System.IO;
using Xunit;

namespace RalvaTro.Tests
{
    public class DatafeedTests
    {
        /// <summary>Tools &gt; Initialize Datafeed connects the program's data feed and Disconnect disconnects it; each item is enabled only when it applies.</summary>
        [Fact]
        public void ToolsItemsConnectAndDisconnectTheFeedAndFollowIt()
        {
            // A GUID-named folder gives the data server a directory of its own, with no files from
            // earlier runs.
            string sDir = Path.Combine(Path.GetTempPath(), "RalvaTro.Tests." + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(sDir);
            VTProcess100.modMain.goDataServer = new VTProcess100.CDataServer(sDir);
            // A new controller is made before the window is built, so the form starts with a fresh
            // one.
            modMain.goConverted = new CMainController();
            using (var form = new mdiMain())
            {
                form.Show();
                form.mnuToolsInitializeDatafeed.PerformClick();
                Assert.True(VTProcess100.modMain.goDataServer.Connected);
                Assert.False(form.mnuToolsInitializeDatafeed.Enabled);
                Assert.True(form.mnuToolsDisconnect.Enabled);

                form.mnuToolsDisconnect.PerformClick();
                Assert.False(VTProcess100.modMain.goDataServer.Connected);
                Assert.True(form.mnuToolsInitializeDatafeed.Enabled);
                Assert.False(form.mnuToolsDisconnect.Enabled);
            }
            Directory.Delete(sDir, true);
        }
    }
}
