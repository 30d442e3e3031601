Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Module modGlobals

    Public gsProductINI As String 'Setup MASTER\SOFTWARE\VELMEVIK\DEVELOPMENT\INSTALL.DAT
    Public gsWinSysDir As String 'c:\windows\system\ or c:\winnt\system32\
    Public gsWinDir As String 'windows directory c:\windows or c:\winnt
    Public gsWinDrive As String 'drive letter that windows resides on.
    Public gsTempDir As String 'temp directory variable c:\windows\temp or c:\temp
    Public gsProductDir As String
    Public gsAppPath As String
    Public gsCommonDir As String
    ''' <summary>
    ''' These objects are created once, when the module is first used, and every caller shares the
    ''' same instance.
    ''' </summary>
    Public goMouse As New CBusy ' hour glass object
    Public goSecurity As New CSecurityEx ' Master Mutex Object, see CSecurityEx class module for explanation.
    Public goDBEngine As dao.DBEngine = New dao.DBEngineClass

End Module
