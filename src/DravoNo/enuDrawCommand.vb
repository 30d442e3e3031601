Imports System.Runtime.InteropServices
<Guid("04D60263-89ED-46D4-B58B-DEB1708FEE0F")> _
Public Enum enuDrawCommand
    ''' <summary>
    ''' Only Pointer is explicit; every later tool counts up from 0, so inserting a member renumbers
    ''' all tools after it.
    ''' </summary>
    enuDrawPointer = 0
    enuDrawSupport
    enuDrawRay
    enuDrawLine
    enuDrawSegment
    enuDrawAlert
    enuDrawEights
    enuDrawFibonacciRetracement
    enuDrawRewardRisk
    enuDrawText
    enuDrawLongSignal 'arrow button selection
    enuDrawShortSignal 'arrow button selection
    enuDrawReinforcingLongSignal 'arrow button selection
    enuDrawReinforcingShortSignal

    ''' <summary>
    ''' Delete follows ReinforcingShortSignal as 14, since the blank line does not reset numbering.
    ''' </summary>
    enuDrawDelete
    enuDrawPriceMagnet
    enuDrawProp
    enuDrawPublish
    enuDrawFulcrum
    enuRegressionChannel 'VT-2533
    enuPitchfork 'VT-2533
    enuFibonacciArc
    enuGannFan
    enuTironeLevels 'VT-8288
    enuDrawCycleLines
    enuDrawFibonacciExt
    enuDrawArc  'VT-5725
    enuDrawEllipse 'VT-10639
    'Rectangle Range Line tools Event // Begin
    enuDrawRectangle
    enuDrawParallelLines
    'Rectangle Range Line tools Event // End
    enuDrawVLine ' VT-2536
    enuDrawArrow 'VT-11034
    enuDrawTarget
    enuDrawInRange
    enuDrawOutRange
    enuDrawSineWave
End Enum
