''' <summary>
''' Where the program runs from, and placing one window inside another.
''' </summary>
Public Module modAppUtils

    ''' <summary>The folder of the running program, without a closing separator.</summary>
    Public ReadOnly Property AppPath() As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(System.IO.Path.DirectorySeparatorChar)
        End Get
    End Property

    ''' <summary>
    ''' Makes hWndNewParent the parent window of hWndChild. Both must be windows of this program's
    ''' controls: the managed way of user32's SetParent, which Mono lacks.
    ''' Returns the previous parent's handle, or IntPtr.Zero.
    ''' </summary>
    Public Function SetParent(ByVal hWndChild As IntPtr, ByVal hWndNewParent As IntPtr) As IntPtr
        Dim oChild As Control = Control.FromHandle(hWndChild)
        Dim oParent As Control = Control.FromHandle(hWndNewParent)
        If oChild Is Nothing OrElse oParent Is Nothing Then Return IntPtr.Zero
        Dim hOld As IntPtr = If(oChild.Parent Is Nothing, IntPtr.Zero, oChild.Parent.Handle)
        oParent.Controls.Add(oChild)
        Return hOld
    End Function

End Module
