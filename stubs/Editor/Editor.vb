Option Strict On
Option Explicit On

Imports System.Windows.Forms

' Stands in for the in-house formula editor library (namespace Editor), which is not in the
' repository: the attributes that mark the language library's script functions for its function
' browser, and the text editor control that the trade plan and condition editors (VTTradePlanEngine100) and the
' formula builder (VTVBA100) show scripts in, here a plain multi-line text box.

Namespace Global.Editor

    ''' <summary>Holds the enumeration that tells which side of a trade a script function's series serves.</summary>
    Public Class CProperty

        ''' <summary>Which series a function returns: the same for long and short, the long (upper) side, or the short (lower) side.</summary>
        Public Enum enuLongsShorts
            Both = 0
            Longs = 1
            Shorts = 2
        End Enum

    End Class

    ''' <summary>
    ''' Describes a script function for the editor: its short name, the indicator class that
    ''' plots it, its category, default parameters, display name, the price fields it reads and
    ''' the side its series serves.
    ''' </summary>
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=False)> _
    Public Class CPropertyAttribute
        Inherits Attribute

        Private ReadOnly msName As String
        Private ReadOnly msClassName As String
        Private ReadOnly msCategory As String
        Private ReadOnly msDefaultParams As String
        Private ReadOnly msDisplayName As String
        Private ReadOnly msPriceFields As String
        Private ReadOnly mnLongsShorts As CProperty.enuLongsShorts

        Public Sub New(ByVal sName As String, ByVal sClassName As String, ByVal sCategory As String, _
                       ByVal sDefaultParams As String, ByVal sDisplayName As String, ByVal sPriceFields As String, _
                       ByVal nLongsShorts As CProperty.enuLongsShorts)
            msName = sName
            msClassName = sClassName
            msCategory = sCategory
            msDefaultParams = sDefaultParams
            msDisplayName = sDisplayName
            msPriceFields = sPriceFields
            mnLongsShorts = nLongsShorts
        End Sub

        Public Sub New(ByVal sName As String, ByVal sClassName As String, ByVal sCategory As String, _
                       ByVal nLongsShorts As CProperty.enuLongsShorts)
            Me.New(sName, sClassName, sCategory, String.Empty, String.Empty, String.Empty, nLongsShorts)
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return msName
            End Get
        End Property

        Public ReadOnly Property ClassName() As String
            Get
                Return msClassName
            End Get
        End Property

        Public ReadOnly Property Category() As String
            Get
                Return msCategory
            End Get
        End Property

        Public ReadOnly Property DefaultParams() As String
            Get
                Return msDefaultParams
            End Get
        End Property

        Public ReadOnly Property DisplayName() As String
            Get
                Return msDisplayName
            End Get
        End Property

        Public ReadOnly Property PriceFields() As String
            Get
                Return msPriceFields
            End Get
        End Property

        Public ReadOnly Property LongsShorts() As CProperty.enuLongsShorts
            Get
                Return mnLongsShorts
            End Get
        End Property

    End Class

    ''' <summary>Marks a method as a function of the formula language.</summary>
    <AttributeUsage(AttributeTargets.Method, AllowMultiple:=False)> _
    Public Class COTLanguageFunctions
        Inherits Attribute
    End Class

    ''' <summary>
    ''' Script text editor: a multi-line text box that raises DocumentChanged with the document
    ''' whenever its text changes or is set.
    ''' </summary>
    Public Class TextEditorControl
        Inherits UserControl

        Public Event DocumentChanged(ByVal sender As Object, ByVal e As Document.DocumentEventArgs)

        Private WithEvents mtxtText As New TextBox
        Private mbShowLineNumbers As Boolean = True

        ''' <param name="bLanguageSyntax">Whether the text is a script of the formula language.</param>
        ''' <param name="sAppPath">The program's folder, which the language assemblies are found under.</param>
        ''' <param name="asLanguageDll">The language assemblies (relative to sAppPath) whose functions scripts call.</param>
        ''' <remarks>The plain text box uses none of the three; they stay for the callers, which pass them.</remarks>
        Public Sub New(ByVal bLanguageSyntax As Boolean, ByVal sAppPath As String, ByVal asLanguageDll() As String)
            mtxtText.Multiline = True
            mtxtText.AcceptsReturn = True
            mtxtText.AcceptsTab = True
            mtxtText.ScrollBars = ScrollBars.Both
            mtxtText.WordWrap = False
            mtxtText.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericMonospace, 9)
            mtxtText.Dock = DockStyle.Fill
            Controls.Add(mtxtText)
        End Sub

        Public Overrides Property Text() As String
            Get
                Return mtxtText.Text
            End Get
            Set(ByVal value As String)
                ' Setting the text replaces the document, so DocumentChanged comes even when the text stays the same.
                If String.Equals(mtxtText.Text, value) Then mtxtText_TextChanged(mtxtText, EventArgs.Empty) Else mtxtText.Text = value
            End Set
        End Property

        Public Property ShowLineNumbers() As Boolean
            Get
                Return mbShowLineNumbers
            End Get
            Set(ByVal value As Boolean)
                mbShowLineNumbers = value
            End Set
        End Property

        Private Sub mtxtText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mtxtText.TextChanged
            RaiseEvent DocumentChanged(Me, New Document.DocumentEventArgs(New Document.TextDocument(mtxtText.Text)))
        End Sub

    End Class

End Namespace

Namespace Global.Editor.Document

    ''' <summary>The text of the document being edited.</summary>
    Public Class TextDocument

        Private ReadOnly msTextContent As String

        Public Sub New(ByVal sTextContent As String)
            msTextContent = sTextContent
        End Sub

        Public ReadOnly Property TextContent() As String
            Get
                Return msTextContent
            End Get
        End Property

    End Class

    Public Class DocumentEventArgs
        Inherits EventArgs

        Private ReadOnly moDocument As TextDocument

        Public Sub New(ByVal oDocument As TextDocument)
            moDocument = oDocument
        End Sub

        Public ReadOnly Property Document() As TextDocument
            Get
                Return moDocument
            End Get
        End Property

    End Class

End Namespace

Namespace Global.Editor.Enums

    ''' <summary>What a formula being edited belongs to, which decides the functions the formula builder offers.</summary>
    Public Enum UserType
        VTMaster = 0
        enuStrategy = 1
        eOrderRoutes = 2
        TrendLine = 3
    End Enum

End Namespace
