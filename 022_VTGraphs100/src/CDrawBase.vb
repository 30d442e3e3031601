Imports DravoNo

''' <summary>
''' What the drawing objects of the option finder (CDrawTarget, CDrawRectangle,
''' CDrawOutsideRange) share: the properties that their owner sets on them (dates, values,
''' zone, line style; keyed by property id) and the chart zone they are drawn in (GraphScale).
''' </summary>
Public MustInherit Class CDrawBase
    Implements IOTGraph

    Private ReadOnly mcolProperties As New Dictionary(Of Short, Object)
    Private mnGraphScale As Integer

    ''' <summary>The value last set under nPropID; Nothing for a property never set.</summary>
    Public Overridable Function GetProperties(ByVal nPropID As Short) As Object
        Dim oValue As Object = Nothing
        mcolProperties.TryGetValue(nPropID, oValue)
        Return oValue
    End Function

    Public Overridable Sub SetProperties(ByVal nPropID As Short, ByVal Value As Object)
        mcolProperties(nPropID) = Value
    End Sub

    Public Overridable Property GraphScale() As Integer
        Get
            Return mnGraphScale
        End Get
        Set(ByVal value As Integer)
            mnGraphScale = value
        End Set
    End Property

End Class
