Imports System.Runtime.InteropServices

''' <summary>
''' A graph drawn on a chart (trend line, fulcrum, trade plan plot). Properties are read and set by
''' number; the tag is the owner's key for the graph.
''' </summary>
<Guid(IOTGraphGUID)> _
Public Interface IOTGraph

    ''' <summary>Property numbers of the utility graphs (the option finder's target area).</summary>
    Enum enuGraphUtilityType
        TargetArea = 1
    End Enum

    Sub Initialize(ByVal oPicture As IOTPicture, ByVal oGraphManager As IOTGraphManager, ByVal oDP As COTDPBase)
    Sub Terminate()
    ReadOnly Property Name() As String
    Function GetProperties(ByVal nPropID As Short) As Object
    Sub SetProperties(ByVal nPropID As Short, ByVal Value As Object)
    Property GraphScale() As Integer
    Function GetTag() As Object
    Sub SetTag(ByVal oTag As Object)
    ReadOnly Property Type() As enuGraphType
    Property Selected() As Boolean
    Function GetSettings() As Byte()
    Sub SetSettings(ByVal oSettings() As Byte)
    ReadOnly Property IsEmpty() As Boolean
    Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)
    Function MouseMove(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
    Function MouseDown(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean
    Function MouseUp(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

End Interface
