' STAND-IN: this file stands in for OLE's font object (stdole.StdFont), which the chart renderer
' hands to graphs and plots and which needs COM to be created. It keeps a GDI+ font and gives and
' takes its name, size (in points), weight and style through the stdole font interfaces.
Imports System.Drawing

''' <summary>The chart's font as the host's font object (stdole.IFont and stdole.Font) over a GDI+ font.</summary>
Public Class CChartFont
    Implements stdole.IFont, stdole.Font

    Private moFont As Font

    Public Sub New(ByVal oFont As Font)
        moFont = oFont
    End Sub

    ''' <summary>The GDI+ font with the name, size and style set on this one.</summary>
    Public ReadOnly Property Font() As Font
        Get
            Return moFont
        End Get
    End Property

    Private Sub SetStyle(ByVal nStyle As FontStyle, ByVal bOn As Boolean)
        moFont = New Font(moFont, If(bOn, moFont.Style Or nStyle, moFont.Style And Not nStyle))
    End Sub

    Public Property Name() As String Implements stdole.IFont.Name, stdole.Font.Name
        Get
            Return moFont.Name
        End Get
        Set(ByVal value As String)
            moFont = New Font(value, moFont.Size, moFont.Style)
        End Set
    End Property

    Public Property Size() As ULong Implements stdole.IFont.Size
        Get
            Return CULng(Math.Round(moFont.SizeInPoints))
        End Get
        Set(ByVal value As ULong)
            moFont = New Font(moFont.FontFamily, CSng(value), moFont.Style)
        End Set
    End Property

    Private Property FontSize() As Decimal Implements stdole.Font.Size
        Get
            Return CDec(moFont.SizeInPoints)
        End Get
        Set(ByVal value As Decimal)
            moFont = New Font(moFont.FontFamily, CSng(value), moFont.Style)
        End Set
    End Property

    Public Property Bold() As Boolean Implements stdole.IFont.Bold, stdole.Font.Bold
        Get
            Return moFont.Bold
        End Get
        Set(ByVal value As Boolean)
            SetStyle(FontStyle.Bold, value)
        End Set
    End Property

    Public Property Italic() As Boolean Implements stdole.IFont.Italic, stdole.Font.Italic
        Get
            Return moFont.Italic
        End Get
        Set(ByVal value As Boolean)
            SetStyle(FontStyle.Italic, value)
        End Set
    End Property

    Public Property Underline() As Boolean Implements stdole.IFont.Underline, stdole.Font.Underline
        Get
            Return moFont.Underline
        End Get
        Set(ByVal value As Boolean)
            SetStyle(FontStyle.Underline, value)
        End Set
    End Property

    Public Property Strikethrough() As Boolean Implements stdole.IFont.Strikethrough, stdole.Font.Strikethrough
        Get
            Return moFont.Strikeout
        End Get
        Set(ByVal value As Boolean)
            SetStyle(FontStyle.Strikeout, value)
        End Set
    End Property

    ''' <summary>700 is bold, 400 regular.</summary>
    Public Property Weight() As Short Implements stdole.IFont.Weight, stdole.Font.Weight
        Get
            Return If(moFont.Bold, 700S, 400S)
        End Get
        Set(ByVal value As Short)
            SetStyle(FontStyle.Bold, value >= 600)
        End Set
    End Property

    Public Property Charset() As Short Implements stdole.IFont.Charset, stdole.Font.Charset
        Get
            Return moFont.GdiCharSet
        End Get
        Set(ByVal value As Short)
            moFont = New Font(moFont.FontFamily, moFont.Size, moFont.Style, moFont.Unit, CByte(value))
        End Set
    End Property

    ''' <summary>There is no GDI font handle here.</summary>
    Public ReadOnly Property hFont() As Integer Implements stdole.IFont.hFont
        Get
            Return 0
        End Get
    End Property

    Public Sub Clone(ByRef ppfont As stdole.IFont) Implements stdole.IFont.Clone
        ppfont = New CChartFont(CType(moFont.Clone(), Font))
    End Sub

    ''' <summary>Throws when the other font differs (as the OLE font answers S_FALSE).</summary>
    Public Sub IsEqual(ByVal pfontOther As stdole.IFont) Implements stdole.IFont.IsEqual
        Dim oOther As CChartFont = TryCast(pfontOther, CChartFont)
        If oOther Is Nothing OrElse Not oOther.moFont.Equals(moFont) Then Throw New Runtime.InteropServices.COMException("The fonts differ.", 1)
    End Sub

    ''' <summary>The GDI+ font is sized in points whatever the device: nothing to scale.</summary>
    Public Sub SetRatio(ByVal cyLogical As Integer, ByVal cyHimetric As Integer) Implements stdole.IFont.SetRatio
    End Sub

    Public Sub AddRefHfont(ByVal hFont As Integer) Implements stdole.IFont.AddRefHfont
    End Sub

    Public Sub ReleaseHfont(ByVal hFont As Integer) Implements stdole.IFont.ReleaseHfont
    End Sub

End Class
