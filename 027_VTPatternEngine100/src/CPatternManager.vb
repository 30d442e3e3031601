Option Strict On
Option Explicit On

''' <summary>
''' The pattern manager that modMain.goPatternMgr holds. Nothing in the build calls a member of it;
''' 032's frmEditAlert.vb, which the build leaves out, calls GetEnabledPatternInfo, which this class does not have.
''' </summary>
Public Class CPatternManager
End Class
