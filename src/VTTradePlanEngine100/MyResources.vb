Namespace My.Resources

    ''' <summary>
    ''' The library's images: the trade panel's expand and collapse buttons and the throttle's
    ''' button. There are no resource files, so each is a blank placeholder of its button's size.
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources

        Friend ReadOnly Property Expand() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(16, 16)
            End Get
        End Property

        Friend ReadOnly Property Collapse() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(16, 16)
            End Get
        End Property

        Friend ReadOnly Property Throttle() As System.Drawing.Bitmap
            Get
                Return New System.Drawing.Bitmap(16, 16)
            End Get
        End Property

    End Module

End Namespace
