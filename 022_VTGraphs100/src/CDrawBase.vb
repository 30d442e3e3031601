Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary
Imports DravoNo

''' <summary>
''' What the drawing objects of the option finder (CDrawTarget, CDrawRectangle,
''' CDrawOutsideRange) share: the properties that their owner sets on them (the dates and values
''' of their corners, zone, line style; keyed by property number, enuOPProperties), the chart
''' zone they are drawn in (GraphScale), and drawing their lines on the chart's picture, with
''' the dates placed by the chart's data (IOTDP).
''' </summary>
Public MustInherit Class CDrawBase
    Inherits CGraphBase

    Private mcolProperties As New Dictionary(Of Short, Object)
    Private mnGraphScale As Integer
    Private moTag As Object
    Private mbSelected As Boolean

    Protected moPicture As IOTPicture
    Protected moDP As COTDPBase

    ''' <summary>The lines of the drawing, as (bar, value) pairs from one corner to the next.</summary>
    Protected MustOverride Function Lines() As List(Of Tuple(Of Single, Single, Single, Single))

    Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)
        moPicture = oPicture
        moDP = oDP
    End Sub

    Public Overrides Sub Terminate()
        moPicture = Nothing
        moDP = Nothing
    End Sub

    ''' <summary>The value last set under nPropID; Nothing for a property never set.</summary>
    Public Overrides Function GetProperties(ByVal nPropID As Short) As Object
        Dim oValue As Object = Nothing
        mcolProperties.TryGetValue(nPropID, oValue)
        Return oValue
    End Function

    Public Overrides Sub SetProperties(ByVal nPropID As Short, ByVal Value As Object)
        mcolProperties(nPropID) = Value
    End Sub

    Public Overrides Property GraphScale() As Integer
        Get
            Return mnGraphScale
        End Get
        Set(ByVal value As Integer)
            mnGraphScale = value
        End Set
    End Property

    Public Overrides Function GetTag() As Object
        Return moTag
    End Function

    Public Overrides Sub SetTag(ByVal oTag As Object)
        moTag = oTag
    End Sub

    Public Overrides Property Selected() As Boolean
        Get
            Return mbSelected
        End Get
        Set(ByVal value As Boolean)
            mbSelected = value
        End Set
    End Property

    ''' <summary>The properties set on the drawing, to be given back to SetSettings.</summary>
    Public Overrides Function GetSettings() As Byte()
        Using oStream As New MemoryStream
            Call New BinaryFormatter().Serialize(oStream, mcolProperties)
            Return oStream.ToArray
        End Using
    End Function

    Public Overrides Sub SetSettings(ByVal oSettings() As Byte)
        Using oStream As New MemoryStream(oSettings)
            mcolProperties = CType(New BinaryFormatter().Deserialize(oStream), Dictionary(Of Short, Object))
        End Using
    End Sub

    ''' <summary>True until the first corner (Date1) is set.</summary>
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Return Not mcolProperties.ContainsKey(enuOPProperties.Date1)
        End Get
    End Property

    ''' <summary>
    ''' Draws the lines of the drawing in the chart's user scale (bars across, values up), in the
    ''' selection colour while selected. Nothing is drawn before the drawing has its picture and
    ''' data, or while it is empty.
    ''' </summary>
    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
        Dim oDP As IOTDP = TryCast(moDP, IOTDP)
        If moPicture Is Nothing OrElse oDP Is Nothing OrElse IsEmpty Then Exit Sub

        Dim nColor As Integer = If(mbSelected, SELECTEDCOLOR, 0)
        If mcolProperties.ContainsKey(enuOPProperties.AllowChanged) Then
            moPicture.LineStyle = CType(mcolProperties(enuOPProperties.AllowChanged), enuLineStyle)
        End If
        For Each tLine As Tuple(Of Single, Single, Single, Single) In Lines()
            moPicture.Line(0, tLine.Item1, tLine.Item2, tLine.Item3, tLine.Item4, nColor)
        Next
    End Sub

    Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Return False
    End Function

    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Return False
    End Function

    Public Overrides Function MouseUp(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
        Return False
    End Function

    ''' <summary>The bar of the chart's data at the date set under nPropID.</summary>
    Protected Function BarProperty(ByVal nPropID As enuOPProperties) As Single
        Dim oDP As IOTDP = CType(moDP, IOTDP)
        Return ConvertDateToTBO(CDate(GetProperties(nPropID)), oDP, False, oDP.Periodicity, oDP.Compression)
    End Function

    Protected Function ValueProperty(ByVal nPropID As enuOPProperties) As Single
        Return CSng(GetProperties(nPropID))
    End Function

    Protected Shared Function Segment(ByVal fX1 As Single, ByVal f1 As Single, ByVal fX2 As Single, ByVal f2 As Single) As Tuple(Of Single, Single, Single, Single)
        Return Tuple.Create(fX1, f1, fX2, f2)
    End Function

End Class
