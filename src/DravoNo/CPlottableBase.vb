''' <summary>
''' Base of everything the host can plot (indicators, systems, stops, signals). Keeps the plug-in's
''' name, its parameters (value, name, type, and the text of string and enumeration parameters) and
''' the colour, style and width of each line it draws. A parameter comes into being when it is first
''' set; NumParameters counts the parameters set so far.
''' </summary>
Public MustInherit Class CPlottableBase
    Implements INSPlottable

    Protected msName As String = String.Empty
    Protected mafParamValue() As Single = New Single() {}
    Protected masParamName() As String = New String() {}
    Protected manParamType() As enuParamType = New enuParamType() {}
    Protected masParamValueString() As String = New String() {}
    Protected manLineColor() As Integer = New Integer() {}
    Protected manLineStyle() As enuLineStyle = New enuLineStyle() {}
    Protected manLineWidth() As Integer = New Integer() {}

    Public Overridable Property Name() As String
        Get
            Return msName
        End Get
        Set(ByVal value As String)
            msName = value
        End Set
    End Property

    Public Overridable ReadOnly Property NumParameters() As Integer
        Get
            Return mafParamValue.Length
        End Get
    End Property

    ''' <summary>
    ''' Grows each of the four parameter arrays that cannot hold nParam; a plug-in may have sized
    ''' mafParamValue alone.
    ''' </summary>
    Private Sub EnsureParameter(ByVal nParam As Integer)
        EnsureIndex(mafParamValue, nParam)
        EnsureIndex(masParamName, nParam)
        EnsureIndex(manParamType, nParam)
        EnsureIndex(masParamValueString, nParam)
    End Sub

    Public Overridable Property ParameterValue(ByVal nParam As Integer) As Single
        Get
            If nParam < 0 OrElse nParam >= mafParamValue.Length Then Return 0
            Return mafParamValue(nParam)
        End Get
        Set(ByVal value As Single)
            EnsureParameter(nParam)
            mafParamValue(nParam) = value
        End Set
    End Property

    Public Overridable Sub SetParameter(ByVal nParam As Integer, ByVal fValue As Single)
        ParameterValue(nParam) = fValue
    End Sub

    Public Overridable Property ParameterName(ByVal nParam As Integer) As String
        Get
            If nParam < 0 OrElse nParam >= masParamName.Length Then Return String.Empty
            Return If(masParamName(nParam), String.Empty)
        End Get
        Set(ByVal value As String)
            EnsureParameter(nParam)
            masParamName(nParam) = value
        End Set
    End Property

    Public Overridable Property ParameterType(ByVal nParam As Integer) As enuParamType
        Get
            If nParam < 0 OrElse nParam >= manParamType.Length Then Return enuParamType.enuParamTypeFloat
            Return manParamType(nParam)
        End Get
        Set(ByVal value As enuParamType)
            EnsureParameter(nParam)
            manParamType(nParam) = value
        End Set
    End Property

    ''' <summary>The text of a string parameter (a reference symbol, a trade scope name).</summary>
    Public Overridable Property ParameterValueString(ByVal nParam As Integer) As String
        Get
            If nParam < 0 OrElse nParam >= masParamValueString.Length Then Return String.Empty
            Return If(masParamValueString(nParam), String.Empty)
        End Get
        Set(ByVal value As String)
            EnsureParameter(nParam)
            masParamValueString(nParam) = value
        End Set
    End Property

    ''' <summary>An enumeration parameter is kept as the text of its chosen item.</summary>
    Public Overridable Property ParameterValueEnum(ByVal nParam As Integer) As String
        Get
            Return ParameterValueString(nParam)
        End Get
        Set(ByVal value As String)
            ParameterValueString(nParam) = value
        End Set
    End Property

    Private Shared Sub EnsureIndex(Of T)(ByRef aValues() As T, ByVal nIndex As Integer)
        If nIndex >= aValues.Length Then ReDim Preserve aValues(nIndex)
    End Sub

    Public Overridable Property LineColor(ByVal nLine As Integer) As System.Drawing.Color
        Get
            If nLine < 0 OrElse nLine >= manLineColor.Length Then Return LineColorDefault(nLine)
            Return System.Drawing.ColorTranslator.FromWin32(manLineColor(nLine))
        End Get
        Set(ByVal value As System.Drawing.Color)
            EnsureIndex(manLineColor, nLine)
            manLineColor(nLine) = System.Drawing.ColorTranslator.ToWin32(value)
        End Set
    End Property

    Public Overridable Property LineStyle(ByVal nLine As Integer) As enuLineStyle
        Get
            If nLine < 0 OrElse nLine >= manLineStyle.Length Then Return LineStyleDefault(nLine)
            Return manLineStyle(nLine)
        End Get
        Set(ByVal value As enuLineStyle)
            EnsureIndex(manLineStyle, nLine)
            manLineStyle(nLine) = value
        End Set
    End Property

    Public Overridable Property LineWidth(ByVal nLine As Integer) As Integer
        Get
            If nLine < 0 OrElse nLine >= manLineWidth.Length Then Return 1
            Return manLineWidth(nLine)
        End Get
        Set(ByVal value As Integer)
            EnsureIndex(manLineWidth, nLine)
            manLineWidth(nLine) = value
        End Set
    End Property

    Public Overridable ReadOnly Property LineColorDefault(ByVal nLine As Integer) As System.Drawing.Color
        Get
            Return System.Drawing.Color.Black
        End Get
    End Property

    Public Overridable ReadOnly Property LineStyleDefault(ByVal nLine As Integer) As enuLineStyle
        Get
            Return enuLineStyle.enuLineStyleSolid
        End Get
    End Property

    ''' <summary>True once the plug-in's rule is ready to run.</summary>
    Public Overridable ReadOnly Property Compiled() As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overridable Sub Dispose()
    End Sub

End Class
