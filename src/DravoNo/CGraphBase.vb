''' <summary>Base of the graphs a chart draws: each IOTGraph member is for the graph to give.</summary>
Public MustInherit Class CGraphBase
    Implements IOTGraph

    ''' <summary>The chart's data that the graph draws on, as Initialize gives it.</summary>
    Protected moDP As COTDPBase

    ''' <summary>
    ''' Every IOTGraph member is MustOverride, so the base adds nothing but the moDP field. It never
    ''' assigns moDP itself, so an override of Initialize has to store oDP there before any subclass
    ''' code that reads moDP runs.
    ''' </summary>
    Public MustOverride Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase) Implements IOTGraph.Initialize
    Public MustOverride Sub Terminate() Implements IOTGraph.Terminate
    Public MustOverride ReadOnly Property Name() As String Implements IOTGraph.Name
    Public MustOverride Function GetProperties(ByVal nPropID As Short) As Object Implements IOTGraph.GetProperties
    Public MustOverride Sub SetProperties(ByVal nPropID As Short, ByVal Value As Object) Implements IOTGraph.SetProperties
    Public MustOverride Property GraphScale() As Integer Implements IOTGraph.GraphScale
    Public MustOverride Function GetTag() As Object Implements IOTGraph.GetTag
    Public MustOverride Sub SetTag(ByVal oTag As Object) Implements IOTGraph.SetTag
    Public MustOverride ReadOnly Property Type() As enuGraphType Implements IOTGraph.Type
    Public MustOverride Property Selected() As Boolean Implements IOTGraph.Selected
    ''' <summary>
    ''' Settings travel as a byte array. When bytes from GetSettings are later given to SetSettings,
    ''' the two overrides must agree on the same byte layout.
    ''' </summary>
    Public MustOverride Function GetSettings() As Byte() Implements IOTGraph.GetSettings
    Public MustOverride Sub SetSettings(ByVal oSettings() As Byte) Implements IOTGraph.SetSettings
    Public MustOverride ReadOnly Property IsEmpty() As Boolean Implements IOTGraph.IsEmpty
    ''' <summary>
    ''' fOri_X, fOri_Y, fWidth and fHeight give the area to draw in, and nStartRec to nEndRec give
    ''' the records to draw.
    ''' </summary>
    Public MustOverride Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer) Implements IOTGraph.Draw
    ''' <summary>
    ''' The mouse handlers receive the same area arguments as Draw, so an override can place fX and
    ''' fY within the area where the graph was drawn. Each handler returns a Boolean to its caller.
    ''' </summary>
    Public MustOverride Function MouseMove(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements IOTGraph.MouseMove
    Public MustOverride Function MouseDown(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements IOTGraph.MouseDown
    Public MustOverride Function MouseUp(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean Implements IOTGraph.MouseUp

End Class
