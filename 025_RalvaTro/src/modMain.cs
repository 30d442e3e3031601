using System;
using System.IO;
using System.Windows.Forms;
using DravoNo;

namespace RalvaTro
{
    /// <summary>The program's start, and the controller that the main window's menus call.</summary>
    public static class modMain
    {
        public static CMainController goConverted;

        [STAThread]
        static void Main()
        {
            modOTError.InitError(Path.GetDirectoryName(Application.ExecutablePath), modGlobalConstants.PRODUCT_NAME + ".log");
            goConverted = new CMainController();
            Application.Run(new mdiMain());
        }
    }
}
