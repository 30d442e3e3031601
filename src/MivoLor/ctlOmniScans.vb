Option Strict On
Option Explicit On

''' <summary>
''' The OmniScans control (IDs in modGUIDs) that modNSDataMain.gctlOmniScans holds; nothing
''' creates it or calls a member of it.
''' </summary>
Friend Class ctlOmniScans
    Inherits System.Windows.Forms.UserControl
End Class
