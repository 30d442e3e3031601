Public MustInherit Class CStrategyBlockBase
    Inherits CPlottableBase

    ''' <summary>
    ''' A strategy block reports a setting that the user picked as a strategy-finder parameter:
    ''' its name (or name path), its type, whether it is a yes/no setting, and the range to try.
    ''' </summary>
    Public Delegate Sub DelegateAddStrategyFinderParameter(ByVal vName As Object, ByVal nFieldType As enuFieldType, _
        ByVal bBoolean As Boolean, ByVal fStart As Single, ByVal fEnd As Single, ByVal fStep As Single)
End Class
