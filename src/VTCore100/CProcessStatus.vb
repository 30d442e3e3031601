Imports DravoNo

''' <summary>
''' The program's process status (DravoNo.modMain.goProcess): what the long job that runs now is
''' doing (ProcessMajor) and whether the user may cancel it. Each new text goes to the program's
''' log, and Changed tells a window that shows it.
''' </summary>
Public Class CProcessStatus
    Implements IOTProcessStatus

    Private msProcessMajor As String = String.Empty
    Private mbProcessIsCancelable As Boolean

    Public Event Changed(ByVal sProcessMajor As String, ByVal bCancelable As Boolean)

    Public Property ProcessMajor() As String Implements IOTProcessStatus.ProcessMajor
        Get
            Return msProcessMajor
        End Get
        Set(ByVal value As String)
            msProcessMajor = If(value, String.Empty)
            If msProcessMajor.Length > 0 Then modOTError.Log(msProcessMajor)
            RaiseEvent Changed(msProcessMajor, mbProcessIsCancelable)
        End Set
    End Property

    Public Property ProcessIsCancelable() As Boolean Implements IOTProcessStatus.ProcessIsCancelable
        Get
            Return mbProcessIsCancelable
        End Get
        Set(ByVal value As Boolean)
            mbProcessIsCancelable = value
            RaiseEvent Changed(msProcessMajor, mbProcessIsCancelable)
        End Set
    End Property

End Class
