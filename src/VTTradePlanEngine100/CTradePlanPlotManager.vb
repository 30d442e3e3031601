' Draws a trade plan's price markers in a column at the chart's price-scale edge, together with
' the plan's stop plots and option profit/loss curves, and turns mouse clicks, drags and
' context-menu picks on those markers into calls on the trade plan manager. Draw asks the manager
' for the plan state and rebuilds matTradingChevron through InitializeChevrons,
' InitializeTradingChevrons and InitializeFulcrumChevrons. SetTypeInfo fills each slot, laying out
' its polygon and stacking overlapping markers. Draw then renders every marker into its own
' picture buffer, and DrawBuffers paints those buffers later. The mouse handlers hit-test the
' array from the last Draw and carry a move across redraws through the bClicked marks and mtState,
' so Draw must complete once before any mouse event has an effect; child graphs kept in mcolGraphs
' are drawn after the stops.
Option Explicit On

Imports DravoNo
Imports VTUtility100
Imports EvveRen
Imports VTCore100
Imports VTIndicators100
Imports VTBrokerageUI100
Imports VTEditor100
Imports C1.Win.C1Chart3D
Imports VTReportingEngine100

Imports System.Drawing.Imaging
Imports System.Drawing



Public Class CTradePlanPlotManager
    Inherits CGraphBase
    Implements IOTGraphManager
    Implements IDisposable

#Region " Constants "
    Private Const MIN_CHEVRON_HEIGHT As Integer = 10
    ''' <summary>
    ''' Point size set on the cloned chart font in Draw and ChevronAreaWidth; TextWidth and
    ''' TextHeight measure with that font, so every marker width, height and text offset scales with
    ''' this value.
    ''' </summary>
    Private Const FONT_SIZE As Integer = 6
    ''' <summary>
    ''' Number of polygon vertices per price marker. SetPolygon fills index 0 as the tip at the
    ''' price, 1 and 4 as the shoulders 4 pixels right of it, and 2 and 3 as the far corners, half a
    ''' text height above and below the tip.
    ''' </summary>
    Private Const CHEVRON_POINTS As Integer = 5
    
    Private Const ETO_CLIPPED As Integer = 4
#End Region

#Region " Private enumerations "
    ''' <summary>
    ''' The first two values double as array indices: slot 0 holds the enuInitial marker and slot 1
    ''' the enuChevron drag marker, and InitializeTradingChevrons indexes the array with nType and
    ''' nType - 1, so reordering these members moves those slots.
    ''' </summary>
    Private Enum enuChevronTypes As Integer
        enuInitial
        enuChevron
        enuOrder
        enuVirtual
        enuPosition
        enuFulcrum
        enuOption
        enuClose
    End Enum
#End Region

#Region " Private structures "
    ''' <summary>
    ''' Interaction state kept across redraws: the order and stop levels being dragged, the slot
    ''' marked clicked (-1 for none), the slot found by the last hover test, which the context-menu
    ''' commands act on, and the plan's edit mode.
    ''' </summary>
    Private Structure TypeState
        Dim fStopLevel As Single
        Dim fOrderLevel As Single
        Dim nClicked As Integer
        Dim nMouseOver As Integer
        Dim bEditMode As Boolean
    End Structure

    ''' <summary>
    ''' One entry per plan step: its bar record and the x of its vertical step line. bDrawn tells
    ''' DrawTradingChevron whether fXPos can anchor a marker connector, and bLastOrder flags the
    ''' final step.
    ''' </summary>
    Private Structure TypeStepRecord
        Dim fXPos As Single
        Dim nRecNum As Integer
        Dim bLastOrder As Boolean
        Dim bDrawn As Boolean
    End Structure

    ''' <summary>
    ''' One marker slot. Price-based markers hold a five-point polygon in afX/afY, while price-less
    ''' ones get a two-point box from DrawNonPriceStops; nBuffer is the picture buffer handle, 0
    ''' while none exists.
    ''' </summary>
    Private Structure TypeTradingChevron
        Dim fCurrentPrice As Single
        ''' <summary>
        ''' Device y actually used to place the marker after clipping and stacking; it differs from
        ''' the y of fCurrentPrice when the marker is clipped to an edge or moved to the y of a
        ''' marker it overlaps.
        ''' </summary>
        Dim fPriceDev2 As Single
        Dim afX() As Single
        Dim afY() As Single
        Dim sLabel As String
        ''' <summary>
        ''' Lower-index slots this marker overlaps. A new partner is written into the last entry and
        ''' the array is then grown by one, so the last entry is a spare and readers stop at Length
        ''' - 2.
        ''' </summary>
        Dim anOverlapPairs() As Integer
        ''' <summary>
        ''' Number of recorded overlap partners; DrawChevronsIntoBuffers shifts the marker right by
        ''' mnWidth times this count and resets it to 0 after drawing.
        ''' </summary>
        Dim nRepeat As Integer
        Dim nType As enuChevronTypes
        Dim nStep As Integer
        Dim nCondition As Integer
        Dim nOrder As Integer
        Dim bClicked As Boolean
        Dim bAvailable As Boolean
        Dim bPriceBased As Boolean
        Dim bThreshold As Boolean
        Dim bHasThreshold As Boolean
        Dim bHasOrderTie As Boolean
        Dim bEntry As Boolean
        Dim bHideFlag As Boolean
        Dim nFillColor As Integer
        Dim nTextColor As Integer
        ''' <summary>
        ''' For a threshold slot, the index of the slot it belongs to (-1 otherwise); nChild is the
        ''' reverse link set on that slot, which bHasThreshold marks.
        ''' </summary>
        Dim nParent As Integer
        Dim nChild As Integer
        ''' <summary>
        ''' Handle from moPicture.CreateBuffer; the draw code creates a buffer only while this is 0,
        ''' and DestroyBuffers zeroes it after freeing.
        ''' </summary>
        Dim nBuffer As Integer
        Dim bFulcrum As Boolean
        Dim nFulcrumID As Integer
        Dim nPeriodicity As enuPeriodicity
        Dim nCompression As Short
        ''' <summary>
        ''' Set by SetTypeInfo when the price's device y lies past the top or bottom limit; clipped
        ''' markers are left out of overlap stacking and draw an edge arrow instead of a body.
        ''' </summary>
        Dim bClipped As Boolean
        Dim sTPExchange As String
        ''' <summary>
        ''' Filled only for the position marker of a spread plan; a click on such a marker replaces
        ''' the chart with this symbol, and its presence suppresses the context menu.
        ''' </summary>
        Dim tSymbolInfo As tSymbol?
    End Structure

    ''' <summary>
    ''' Integer device rectangle of a marker's label area, used as the clip box for its label and
    ''' flag text.
    ''' </summary>
    Private Structure TypeRect
        Dim nLeft As Integer
        Dim nTop As Integer
        Dim nRight As Integer
        Dim nBottom As Integer
    End Structure
#End Region

#Region " Private Variables "

    ' DAT-1220
    Private moTradePlanManager As ITradePlanManager
    Private moDataManager As IDataManager
    Private moGraphManager As IOTGraphManager
    ''' <summary>
    ''' Plot created on the first DrawStopsIntoBuffers call through the outer graph manager and
    ''' reused afterwards; the stop conditions plot into it.
    ''' </summary>
    Private moPlot As CSystemPlotExBase
    Private moPicture As IOTPicture
    ''' <summary>
    ''' Rebuilt on every right-click by InitializeChevronMenu; WithEvents routes its Click to
    ''' moChevronMenu_Click.
    ''' </summary>
    Private WithEvents moChevronMenu As New CContextMenu
    Private moTemplate As CChartTemplate
    Private moOTUtility As IOTUtility
    ''' <summary>
    ''' Chart background read on each layout pass; the color rules test bytes of it to pick marker
    ''' fill, text and border values.
    ''' </summary>
    Private mnColorBackground As Integer
    Private matStepRecord() As TypeStepRecord
    ''' <summary>
    ''' Marker slots rebuilt on each layout pass. Slots 0 (initial marker) and 1 (drag marker)
    ''' survive rebuilds with their prices and clicked marks; every later slot is recreated from the
    ''' plan state.
    ''' </summary>
    Private matTradingChevron() As TypeTradingChevron
    Private mtState As TypeState
    ''' <summary>
    ''' Set when a left press lands on a marker and cleared on release. mbDragging is set only once
    ''' MouseMove moves a draggable marker, and MouseUp uses it to tell a click from a drop.
    ''' </summary>
    Private mbMovingTradingChevron As Boolean
    Private mbDragging As Boolean
    ''' <summary>
    ''' Extra margins in device units that ClipTradingChevron adds at the top and bottom limits so
    ''' stacked markers clipped to an edge fit; they grow to 3 pixels per overlap and are reset to 0
    ''' after each Draw.
    ''' </summary>
    Private mnMaxHeightTop As Integer
    Private mnMaxHeightBottom As Integer
    Private mnHeight As Integer
    Private mnWidth As Integer
    Private mnChevronWidth As Integer
    ''' <summary>
    ''' Count of price-less virtuals and orders; ClipTradingChevron raises the bottom limit by one
    ''' row of boxes per four of them. CalcNonPriceConditions only adds to it, so the drawing pass
    ''' resets it afterwards.
    ''' </summary>
    Private mnNonPriceConditions As Integer
    Private msFormat As String
    ''' <summary>
    ''' Device size of one pixel, read from the picture on each layout pass; every pixel offset in
    ''' the layout is a multiple of these.
    ''' </summary>
    Private mfOnePixelSizeX As Single
    Private mfOnePixelSizeY As Single
    Private moFont As stdole.IFont
    Private mbScaleAtLeft As Boolean
    Private mbSelected As Boolean = False
    Private mnChartZone As enuPCDChartZone
    ''' <summary>
    ''' Last bar record from GetLastBarInfo, used as the end record of stop plots for plans that are
    ''' not completed.
    ''' </summary>
    Private mnEndRec As Integer
    Private mnStopsBuffer As Integer
    Private mnOptionCurvesBuffer As Integer
    ''' <summary>
    ''' Child graphs keyed by the integer tag AddGraph assigns from mnGraphKey.
    ''' </summary>
    Private mcolGraphs As New SortedList(32)
    Private mnGraphKey As Integer
    ''' <summary>
    ''' Set by a completed Draw and cleared by Terminate; the mouse handlers return False while it
    ''' is False.
    ''' </summary>
    Private mbDrawn As Boolean
    ''' <summary>Set when the last Draw put a marker into the chart, one not clipped away.</summary>
    Private mbMarkerDrawn As Boolean
#End Region

#Region " Initialization "
    ''' <summary>
    ''' Only the collaborators are stored; the picture and data series arrive later through
    ''' Initialize, and the marker array stays Nothing until the first layout pass.
    ''' </summary>
    Friend Sub New(ByVal oTradePlanManager As ITradePlanManager, _
               ByVal oDataManager As IDataManager, _
               ByVal oOTUtility As IOTUtility)

        moTradePlanManager = oTradePlanManager
        moDataManager = oDataManager
        moOTUtility = oOTUtility

    End Sub
#End Region

#Region " IDisposable interface "
    ''' <summary>
    ''' Drops the references without freeing picture buffers; buffers are released by Terminate
    ''' through DestroyBuffers while the picture is still set.
    ''' </summary>
    Private Sub Dispose() Implements IDisposable.Dispose

        moTradePlanManager = Nothing
        moDataManager = Nothing
        moOTUtility = Nothing
        mcolGraphs = Nothing
        moChevronMenu = Nothing
        System.GC.SuppressFinalize(Me)

    End Sub
#End Region

#Region " IOTGraphManager interface "
    ''' <summary>
    ''' Tags get increasing keys from mnGraphKey, unique until all graphs are deleted or Terminate
    ''' resets the key. The child is initialized with this object's current picture and data series,
    ''' so adding a graph before Initialize hands it Nothing.
    ''' </summary>
    Private Sub AddGraph(ByVal oGraph As IOTGraph, ByVal nChartZone As enuPCDChartZone) Implements IOTGraphManager.AddGraph

        oGraph.SetTag(mnGraphKey)
        mnGraphKey = mnGraphKey + 1

        mcolGraphs.Add(oGraph.GetTag(), oGraph)
        oGraph.GraphScale = nChartZone
        oGraph.Initialize(moPicture, Me, moDP)

    End Sub

    ''' <summary>
    ''' Nothing means remove all: every graph is terminated and both the list and the key restart;
    ''' otherwise the given graph is terminated and removed by its tag.
    ''' </summary>
    Private Sub DeleteGraph(ByRef oGraph As Object) Implements IOTGraphManager.DeleteGraph

        Dim oG As IOTGraph

        If oGraph Is Nothing Then
            For Each oG In mcolGraphs.Values
                oG.Terminate()
            Next
            mcolGraphs = New SortedList
            mnGraphKey = 0
        Else
            oG = CType(oGraph, IOTGraph)
            oG.Terminate()
            mcolGraphs.Remove(oG.GetTag())
        End If

    End Sub

    Private ReadOnly Property OTPicture() As IOTPicture Implements IOTGraphManager.OTPicture
        Get
            OTPicture = moPicture
        End Get
    End Property

    ''' <summary>
    ''' These graph-manager members are not supported by this class and throw
    ''' NotImplementedException; stop plots are created through the outer manager held in
    ''' moGraphManager.
    ''' </summary>
    Private Function CreateSystemPlot(ByVal oDP As IOTDP, _
                                      ByVal nPeriodicity As enuPeriodicity, _
                                      ByVal nCompression As Short, _
                                      ByVal sCaption As String, _
                                      ByVal sName As String, _
                                      ByVal nPlotType As enuPlotType, _
                                      ByVal sProgId As String, _
                                      ByVal oChild As Object) As IOTSystemPlotEx _
    Implements IOTGraphManager.CreateSystemPlot
        Throw New NotImplementedException("IOTGraphManager_CreateSystemPlot: not implemented.")

    End Function

    Private Sub DeleteSystemPlot(ByVal oSystemPlot As IOTSystemPlotEx) _
    Implements IOTGraphManager.DeleteSystemPlot
        Throw New NotImplementedException("IOTGraphManager_DeleteSystemPlot: not implemented.")

    End Sub

    Private Property GraphMode() As enuPCDGraphMode Implements IOTGraphManager.GraphMode
        Get
            Throw New NotImplementedException("IOTGraphManager_GraphMode: not implemented.")
        End Get
        Set(ByVal value As enuPCDGraphMode)
            Throw New NotImplementedException("IOTGraphManager_GraphMode: not implemented.")
        End Set
    End Property

    Private ReadOnly Property SelectedGraph() As IOTGraph Implements IOTGraphManager.SelectedGraph
        Get
            Throw New NotImplementedException("IOTGraphManager_SelectedGraph: not implemented.")
        End Get
    End Property

    ''' <summary>
    ''' These interface handlers do nothing and return False; mouse handling runs through the
    ''' CGraphBase overrides further down.
    ''' </summary>
    Private Function DoubleClick(ByVal fX As Single, ByVal fY As Single) As Boolean _
                            Implements IOTGraphManager.DoubleClick
    End Function

    Private Function KeyDown(ByVal nKeyCode As Short, ByVal nShift As enuKeyMasks) As Boolean _
                            Implements IOTGraphManager.KeyDown
    End Function

    Private Overloads Function MouseDown(ByVal nButton As enuMouseButtons, _
                               ByVal nShift As enuKeyMasks, _
                               ByVal fX As Single, ByVal fY As Single) As Boolean _
                            Implements IOTGraphManager.MouseDown
    End Function

    Private Overloads Function MouseMove(ByVal nButton As enuMouseButtons, _
                               ByVal nShift As enuKeyMasks, _
                               ByVal fX As Single, _
                               ByVal fY As Single) As Boolean _
                            Implements IOTGraphManager.MouseMove
    End Function

    Private Overloads Function MouseUp(ByVal nButton As enuMouseButtons, _
                               ByVal nShift As enuKeyMasks, _
                               ByVal fX As Single, _
                               ByVal fY As Single) As Boolean _
                            Implements IOTGraphManager.MouseUp
    End Function
#End Region

#Region " IOTGraph interface "
    ''' <summary>
    ''' Stores the picture, the outer graph manager and the data series; all marker state is built
    ''' later by Draw.
    ''' </summary>
    Public Overrides Sub Initialize(ByVal oPicture As IOTPicture, _
                          ByVal oGraphManager As IOTGraphManager, _
                          ByVal oDP As COTDPBase)

        Dim sMethodName As String = String.Empty

        Try
            moPicture = oPicture
            moGraphManager = oGraphManager
            moDP = oDP

            If moDP Is Nothing Then Return

        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
        End Try


    End Sub

    ''' <summary>
    ''' Buffers are destroyed before moPicture is cleared because DestroyBuffers needs the picture
    ''' to free them; clearing mbDrawn makes the mouse handlers ignore input until the next Draw.
    ''' </summary>
    Public Overrides Sub Terminate()

        Dim oGraph As CGraphBase
        Dim sMethodName As String = String.Empty

        Try

            Call DestroyBuffers()
            mbDrawn = False

            moDP = Nothing
            moPicture = Nothing
            moGraphManager = Nothing
            moPlot = Nothing
            moTemplate = Nothing

            For Each oGraph In mcolGraphs.Values
                oGraph.Terminate()
            Next
            mcolGraphs.Clear()
            mnGraphKey = 0

        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
        End Try

    End Sub

    ''' <summary>
    ''' Adds the data series' symbol when one is set, giving "TradePlanPlotManager: " followed by
    ''' the symbol.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Dim sMethodName As String = String.Empty

            Try
                Dim sName As String

                sName = "TradePlanPlotManager: "
                If moDP IsNot Nothing Then
                    sName = sName & CType(moDP, CNSDPBase).Symbol
                End If

                Name = sName
            Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
                modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
            End Try


        End Get
    End Property

    ''' <summary>
    ''' Only the chart-zone property is supported; any other id throws ApplicationException into the
    ''' error handler below.
    ''' </summary>
    Public Overrides Function GetProperties(ByVal nPropID As Short) As Object

        Dim sMethodName As String = String.Empty

        Try
            Select Case CType(nPropID, enuGraphProp)
                Case enuGraphProp.giGRAPH_PROP_CHARTZONE
                    GetProperties = mnChartZone
                Case Else
                    Throw New ApplicationException("Invalid signal property: " & CType(nPropID, enuGraphProp).ToString)
            End Select

        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
        End Try


    End Function

    Public Overrides Sub SetProperties(ByVal nPropID As Short, ByVal Value As Object)

        Dim sMethodName As String = String.Empty

        Try
            Select Case CType(nPropID, enuGraphProp)
                Case enuGraphProp.giGRAPH_PROP_CHARTZONE
                    mnChartZone = CType(Value, enuPCDChartZone)
                Case Else
                    Throw New ApplicationException("Invalid signal property: " & _
                                    CType(nPropID, enuGraphProp).ToString)
            End Select

        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
        End Try

    End Sub

    ''' <summary>
    ''' Reads 0, and the setter keeps nothing.
    ''' </summary>
    Public Overrides Property GraphScale() As Integer
        Get
            Dim sMethodName As String = String.Empty

            Try
                GraphScale = 0

            Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
                modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
            End Try


        End Get
        Set(ByVal Value As Integer)

        End Set
    End Property

    ''' <summary>
    ''' This graph keeps no tag, type or settings: the getters return Nothing or 0 and the setters
    ''' discard their input.
    ''' </summary>
    Public Overrides Function GetTag() As Object
        Dim sMethodName As String = String.Empty

        Try
            GetTag = Nothing

        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
        End Try

    End Function

    Public Overrides Sub SetTag(ByVal oTag As Object)

        Dim sMethodName As String = String.Empty

        Try

        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
        End Try

    End Sub

    Public Overrides ReadOnly Property Type() As enuGraphType
        Get
            Dim sMethodName As String = String.Empty

            Try
                Type = 0

            Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
                modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
            End Try


        End Get
    End Property

    ''' <summary>
    ''' Reflects the hit test of the last mouse handler; the setter overwrites it directly.
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            Dim sMethodName As String = String.Empty

            Try
                Selected = mbSelected

            Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
                modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
            End Try


        End Get
        Set(ByVal sNewValue As Boolean)
            mbSelected = sNewValue
        End Set
    End Property

    Public Overrides Function GetSettings() As Byte()

        Dim sMethodName As String = String.Empty

        Try
            GetSettings = Nothing

        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
        End Try

    End Function

    Public Overrides Sub SetSettings(ByVal oSettings() As Byte)

        Dim sMethodName As String = String.Empty

        Try

        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
        End Try

    End Sub

    ''' <summary>
    ''' True until Initialize supplies a data series.
    ''' </summary>
    Public Overrides ReadOnly Property IsEmpty() As Boolean
        Get
            Dim sMethodName As String = String.Empty

            Try
                IsEmpty = moDP Is Nothing

            Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
                modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Rebuilds all markers, stops and option curves into picture buffers; nothing is painted to
    ''' the chart here, DrawBuffers does that. An early return leaves mbDrawn as it was, so mouse
    ''' handling keeps using the layout of the previous complete Draw.
    ''' </summary>
    Public Overrides Sub Draw(ByVal fOri_X As Single, ByVal fOri_Y As Single, ByVal fWidth As Single, ByVal fHeight As Single, ByVal nStartRec As Integer, ByVal nEndRec As Integer)

        Dim oState As ITradePlan.TypeTradePlanState
        Dim dLastBarDate As Date
        Dim dLastClose As Double
        Dim sMethodName As String = String.Empty
        ' Static locals of an instance method belong to the instance, so this guards each object
        ' against reentrant calls; the inner Finally clears it so an exception does not block
        ' later draws.
        Static sbNested As Boolean

        Try
            If moPicture Is Nothing Then Return
            If moDP Is Nothing OrElse DirectCast(moDP, CNSDPBase).NumRec <= 0 Then Return
            If moTradePlanManager Is Nothing Then Return

            ' A call arriving while a Draw is already running returns at once without touching the
            ' buffers.
            If sbNested Then Return
            Try
                sbNested = True

                ' Dashboard mode shows no markers.
                If moOTUtility.Mode = CInt(enuMode.enuModeDashboard) Then Return
                ' Markers are drawn only for the symbol types listed here; any other type returns
                ' without drawing.
                If DirectCast(moDP, CNSDPBase).SymbolType <> enuSymbolType.enuIndex AndAlso DirectCast(moDP, CNSDPBase).SymbolType <> enuSymbolType.enuContinuousContainer _
                   AndAlso DirectCast(moDP, CNSDPBase).SymbolType <> enuSymbolType.enuStockDividendAdjusted _
                   AndAlso DirectCast(moDP, CNSDPBase).SymbolType <> enuSymbolType.enuMergerAdjusted AndAlso DirectCast(moDP, CNSDPBase).SymbolType <> enuSymbolType.enuActive _
                   AndAlso DirectCast(moDP, CNSDPBase).SymbolType <> enuSymbolType.enuCombination _
                   AndAlso DirectCast(moDP, CNSDPBase).SymbolType <> enuSymbolType.enuFutureSpread Then Return
                ' A continuous-container series whose symbol is a continuous contract is excluded
                ' as well.
                If DirectCast(moDP, CNSDPBase).SymbolType = enuSymbolType.enuContinuousContainer AndAlso CTradePlanUtils.IsContinuousContract(DirectCast(moDP, CNSDPBase).Symbol) Then Return

                ' Stores the last bar record in mnEndRec for the stop plots; the date and close
                ' outputs are not used further in this method.
                moDataManager.GetLastBarInfo(CType(moDP, CNSDPBase), False, mnEndRec, dLastBarDate, dLastClose)

                moTemplate = CType(moPicture, INSChart).Template
                If moTemplate Is Nothing Then Return

                ' The chart's font is cloned before resizing, so setting the smaller marker size
                ' does not change the chart's own font.
                CType(moPicture.GetGraphFont(), stdole.IFont).Clone(moFont)

                moFont.Size = FONT_SIZE

                If moTradePlanManager Is Nothing Then Return
                ' The current order level from mtState is passed in, so the returned state
                ' reflects a drag in progress.
                oState = moTradePlanManager.TradePlanState(CType(moDP, CNSDPBase), mtState.fOrderLevel)

                ' Old buffers go first; the rebuild creates fresh ones for the slots that exist in
                ' this pass.
                Call DestroyBuffers()
                Call InitializeChevrons(oState)

                ' Cleared here and set by DrawTradingChevron when a marker body is drawn, so
                ' MarkerDrawn describes this pass only.
                mbMarkerDrawn = False
                Call DrawChevronsIntoBuffers(oState)
                ' Stops and option curves are drawn only when the plan's exchange matches the
                ' chart's, ignoring case, and the periodicities match; DrawStopsIntoBuffers checks
                ' compression itself, and curves are skipped once the plan is completed.
                If StrComp(oState.tSymbolInfo.sExchange, DirectCast(moDP, CNSDPBase).Exchange, vbTextCompare) = 0 AndAlso oState.nPeriodicity = DirectCast(moDP, CNSDPBase).Periodicity Then
                    Call DrawStopsIntoBuffers(fOri_X, fOri_Y, fWidth, fHeight, nStartRec, nEndRec, oState.sAccountName)
                    If Not oState.bCompleted Then
                        Call DrawOptionCurvesIntoBuffer(oState)
                    End If
                End If
                ' The edge margins grown during layout are cleared so the next pass starts from
                ' zero.
                mnMaxHeightTop = 0
                mnMaxHeightBottom = 0
                ' Mouse handling is enabled only from here on.
                mbDrawn = True

            Finally
                sbNested = False
            End Try
        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
        End Try

    End Sub

    ''' <summary>
    ''' Tracks hovering and, while a left-button move is in progress, turns the pointer y into a
    ''' price for the marked slot, rounded to the tick size, updating the plan live for orders and
    ''' price-based virtual stops. Returns whether the pointer is over a marker or box or a move is
    ''' going on.
    ''' </summary>
    Public Overrides Function MouseMove(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, _
            ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
            ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

        Dim nClickedChevron As Integer
        Dim bShowMenu As Boolean
        Dim fLevel As Single
        Dim fDummy As Single
        Dim sMethodName As String = String.Empty

        Try

            If Not mbDrawn Then
                MouseMove = False
                Exit Function
            End If

            'CAL-2628
            mbSelected = WithinTradingChevron(fX, fY, False, mtState.nMouseOver, bShowMenu) Or WithinNonPriceStop(fX, fY) Or mbMovingTradingChevron

            ' The hover test leaves mtState.nMouseOver at the slot hit, or at 0 when nothing is
            ' hit because WithinTradingChevron starts its result at 0; the Or operators evaluate
            ' all three tests.
            If (mbSelected Or mbMovingTradingChevron) Then
                If mbMovingTradingChevron AndAlso (nButton = enuMouseButtons.genuMouseLeft) Then
                    ' A rebuild can drop the clicked mark, so when no slot is marked the marker
                    ' under the pointer is marked again with bUpdate True before giving up.
                    nClickedChevron = GetClicked()

                    If nClickedChevron < 0 Then
                        WithinTradingChevron(fX, fY, True, mtState.nMouseOver, bShowMenu)

                        nClickedChevron = GetClicked()
                    End If

                    If nClickedChevron < 0 Then
                        Exit Function
                    Else
                        ' While a started, unfinished plan exists, a position marker is not moved;
                        ' -1 skips the update below. And is not short-circuited, so PlanExists is
                        ' queried whenever a slot was found.
                        If matTradingChevron(nClickedChevron).nType = enuChevronTypes.enuPosition And PlanExists() Then
                            'DAT-2472
                            nClickedChevron = -1
                        End If
                    End If

                    If nClickedChevron >= 0 Then
                        ' The initial marker takes its price from its own afY(2) edge less 2
                        ' instead of the pointer y; every other marker follows the pointer.
                        If matTradingChevron(nClickedChevron).nType = enuChevronTypes.enuInitial Then
                            CScaling.ConvertCoordinates(moPicture.UserScales(enuScaleTypes.enuScaleDevice), False, fX, matTradingChevron(nClickedChevron).afY(2) - 2, fDummy, fLevel)
                            ' Rounded through COrderUtils.RoundPrice to the series' tick size
                            ' before it is stored.
                            matTradingChevron(nClickedChevron).fCurrentPrice = CSng(COrderUtils.RoundPrice(fLevel, DirectCast(moDP, CNSDPBase).TickSize))
                        Else
                            CScaling.ConvertCoordinates(moPicture.UserScales(enuScaleTypes.enuScaleDevice), False, fX, fY, fDummy, fLevel)
                            matTradingChevron(nClickedChevron).fCurrentPrice = CSng(COrderUtils.RoundPrice(fLevel, DirectCast(moDP, CNSDPBase).TickSize))
                        End If

                        ' Remembered so SetTypeInfo and InitializeTradingChevrons re-mark this
                        ' slot as clicked when Draw rebuilds the array during the move.
                        mtState.nClicked = nClickedChevron

                        ' Order markers push the new level to the manager at once through
                        ' AdjustOrder; initial and drag markers only record the level, which
                        ' MouseUp applies through EditTradePlan; price-based virtual stops go
                        ' through AdjustStop.
                        If matTradingChevron(nClickedChevron).nType = enuChevronTypes.enuOrder Then
                            mtState.fOrderLevel = matTradingChevron(nClickedChevron).fCurrentPrice

                            Call AdjustOrder(nClickedChevron)
                        ElseIf matTradingChevron(nClickedChevron).nType = enuChevronTypes.enuInitial OrElse matTradingChevron(nClickedChevron).nType = enuChevronTypes.enuChevron Then
                            mtState.fOrderLevel = matTradingChevron(nClickedChevron).fCurrentPrice
                        ElseIf matTradingChevron(nClickedChevron).nType = enuChevronTypes.enuVirtual And matTradingChevron(nClickedChevron).bPriceBased Then
                            mtState.fStopLevel = matTradingChevron(nClickedChevron).fCurrentPrice

                            Call AdjustStop(nClickedChevron)
                        End If
                    End If


                    ' Position, close and fulcrum markers never set mbDragging, so MouseUp handles
                    ' them as clicks even when the pointer moved.
                    If (nClickedChevron >= 0) AndAlso
                       (matTradingChevron(nClickedChevron).nType <> enuChevronTypes.enuPosition) AndAlso
                       (matTradingChevron(nClickedChevron).nType <> enuChevronTypes.enuClose) AndAlso
                       (Not matTradingChevron(nClickedChevron).bFulcrum) Then mbDragging = True
                End If
            End If

            MouseMove = mbSelected

        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
        End Try

    End Function

    ''' <summary>
    ''' Left button starts a move on the marker under the pointer; right button opens the context
    ''' menu for it. Returns whether a marker was hit.
    ''' </summary>
    Public Overrides Function MouseDown(ByVal nButton As enuMouseButtons, ByVal Shift As enuKeyMasks, _
            ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
            ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

        Dim nIndex As Integer
        Dim bShowMenu As Boolean
        Dim fScreenX As Single
        Dim fScreenY As Single
        Dim sMethodName As String = String.Empty

        Try
            If Not mbDrawn Then
                MouseDown = False
                Exit Function
            End If

            ' Cleared first so a press on empty space, or with another button, reports no
            ' selection.
            mbSelected = False
            If nButton = enuMouseButtons.genuMouseLeft Then
                mbSelected = AdjustTradingChevron(fX, fY)
            ElseIf nButton = enuMouseButtons.genuMouseRight Then
                mbSelected = WithinTradingChevron(fX, fY, False, nIndex, bShowMenu)

                If mbSelected Then
                    ' Order markers tied to a real order, index 0 or above, may offer Cancel Order
                    ' in the menu.
                    Dim bOrder As Boolean = matTradingChevron(nIndex).nType = enuChevronTypes.enuOrder AndAlso matTradingChevron(nIndex).nOrder >= 0
                    ' The initial marker gets its own menu and returns here; if
                    ' InitializeChevronMenu returns False, handling falls through to the general
                    ' menu below.
                    If matTradingChevron(nIndex).nType = enuChevronTypes.enuInitial Then
                        If InitializeChevronMenu(True, False, False, moChevronMenu) Then
                            ' Chart coordinates are scaled to screen pixels for the menu position.
                            moPicture.ScaleScreenCoordinates(True, fX, fY, fScreenX, fScreenY)
                            moChevronMenu.Show(New IntPtr(CType(moPicture, INSChart).ChartHandle), CInt(fScreenX), CInt(fScreenY))
                            MouseDown = mbSelected
                            Exit Function
                        End If
                    End If
                    ' The close marker never opens a menu; other markers do only when the hit test
                    ' set bShowMenu.
                    If matTradingChevron(nIndex).nType <> enuChevronTypes.enuClose Then
                        If bShowMenu Then
                            If InitializeChevronMenu(False, matTradingChevron(nIndex).nType = enuChevronTypes.enuVirtual, bOrder, moChevronMenu) Then
                                moPicture.ScaleScreenCoordinates(True, fX, fY, fScreenX, fScreenY)
                                moChevronMenu.Show(New IntPtr(CType(moPicture, INSChart).ChartHandle), CInt(fScreenX), CInt(fScreenY))
                            End If
                        End If
                    End If
                End If
            End If

            MouseDown = mbSelected

        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
        End Try

    End Function

    ''' <summary>
    ''' Ends a move started by MouseDown. Without a drag the release is a click and acts by marker
    ''' type; after a drag the first marked slot is dropped and its new level is committed. Drag
    ''' flags are cleared in Finally whatever happens.
    ''' </summary>
    Public Overrides Function MouseUp(ByVal Button As enuMouseButtons, ByVal Shift As enuKeyMasks, _
            ByVal fX As Single, ByVal fY As Single, ByVal fOri_X As Single, ByVal fOri_Y As Single, _
            ByVal fWidth As Single, ByVal fHeight As Single) As Boolean

        Dim nIndex As Integer = 0
        Dim bEditPosition As Boolean
        Dim fLevel As Single
        Dim fTitleBottom As Single
        Dim fVolumeTop As Single
        Dim fPriceTop As Single
        Dim sMethodName As String = String.Empty

        Try
            If Not mbDrawn Then
                MouseUp = False
                Exit Function
            End If

            ' Nothing happens here unless MouseDown started a move on a marker.
            If mbMovingTradingChevron Then
                nIndex = GetClicked()
                ' Click branch: the marked slot was not dragged.
                If Not mbDragging AndAlso nIndex >= 0 Then
                    If matTradingChevron(nIndex).nType <> enuChevronTypes.enuInitial Then
                        matTradingChevron(nIndex).bClicked = False

                        ' Position marker: a spread-plan marker replaces the chart with the spread
                        ' symbol; otherwise, on the same exchange the chart switches to the plan's
                        ' periodicity when IsPCValid accepts it, and on another exchange the
                        ' sessions view is switched.
                        If matTradingChevron(nIndex).nType = enuChevronTypes.enuPosition Then
                            If matTradingChevron(nIndex).tSymbolInfo.HasValue Then
                                With matTradingChevron(nIndex).tSymbolInfo.Value
                                    moOTUtility.ReplaceChart(.sSymbol, .sCountry, .sExchange, .nSymbolType, matTradingChevron(nIndex).nPeriodicity, matTradingChevron(nIndex).nCompression)
                                End With
                            Else
                                'DAT-952
                                If StrComp(matTradingChevron(nIndex).sTPExchange, moDP.TradePeriodPC.Exchange, vbTextCompare) = 0 Then
                                    If CTradePlanUtils.IsPCValid(matTradingChevron(nIndex).nPeriodicity, matTradingChevron(nIndex).nCompression, moOTUtility) Then
                                        moOTUtility.PeriodicityCompression(matTradingChevron(nIndex).nPeriodicity, matTradingChevron(nIndex).nCompression)
                                    End If
                                Else
                                    moOTUtility.SwitchSessionsView(moDP.Symbol, moDP.Country, moDP.Exchange, moDP.SymbolType)
                                End If
                            End If
                        ElseIf matTradingChevron(nIndex).nType = enuChevronTypes.enuVirtual Then
                            'VIR-004
                            Call ShowStopDetails(nIndex)
                        ElseIf matTradingChevron(nIndex).nType = enuChevronTypes.enuOrder Then
                            ' Clicking the entry order marker opens the plan editor; other orders
                            ' show their stop details.
                            If matTradingChevron(nIndex).bEntry Then
                                Call EditTradePlan(0, False, False)
                            Else
                                'VIR-004
                                Call ShowStopDetails(nIndex)
                            End If
                        ElseIf matTradingChevron(nIndex).nType = enuChevronTypes.enuOption Then
                            Call EditTradePlan(0, False, False)
                        ElseIf matTradingChevron(nIndex).bFulcrum Then
                            If DirectCast(moDP, CNSDPBase).Periodicity <> matTradingChevron(nIndex).nPeriodicity Or DirectCast(moDP, CNSDPBase).Compression <> matTradingChevron(nIndex).nCompression Then
                                moOTUtility.PeriodicityCompression(matTradingChevron(nIndex).nPeriodicity, matTradingChevron(nIndex).nCompression)
                            Else
                                Call EditFulcrum(matTradingChevron(nIndex).nFulcrumID)
                            End If
                        End If
                    Else
                        ' Clicking the initial marker opens the plan editor at level 0.
                        EditTradePlan(0, False, False)
                    End If
                Else
                    ' Drop branch. When slot 0 is marked, the initial marker was moved, which is
                    ' handled as a position edit below.
                    bEditPosition = matTradingChevron(0).bClicked
                    If bEditPosition Then
                        matTradingChevron(0).bClicked = False
                    Else
                        ' The first marked slot decides: slots 1 and 2 store their price as the
                        ' order level, later slots as the stop level.
                        For nIndex = 1 To matTradingChevron.Length - 1
                            If matTradingChevron(nIndex).bClicked Then
                                matTradingChevron(nIndex).bClicked = False
                                If nIndex = 1 Or nIndex = 2 Then
                                    mtState.fOrderLevel = matTradingChevron(nIndex).fCurrentPrice
                                Else
                                    mtState.fStopLevel = matTradingChevron(nIndex).fCurrentPrice
                                End If

                                ' A dropped drag marker edits the running plan with a stop added;
                                ' with no running plan it requests a position edit below, unless
                                ' the marker belongs to a fulcrum.
                                If matTradingChevron(nIndex).nType = enuChevronTypes.enuChevron Then
                                    If PlanExists() Then
                                        ' Slot 0's price is cleared so the next layout pass does
                                        ' not take it as a pending position edit.
                                        matTradingChevron(0).fCurrentPrice = 0
                                        Call EditTradePlan(mtState.fOrderLevel, mbDragging, True)
                                        Exit For
                                    Else
                                        bEditPosition = Not matTradingChevron(nIndex).bFulcrum
                                    End If
                                ElseIf matTradingChevron(nIndex).nType = enuChevronTypes.enuOrder Then
                                    Call ReplaceOrder(nIndex)
                                    Exit For
                                ElseIf matTradingChevron(nIndex).nType = enuChevronTypes.enuVirtual Then
                                    Call ReplaceStop(nIndex)
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                End If

                ' The move ends here whatever branch ran.
                mbMovingTradingChevron = False
                mtState.nClicked = -1
            End If

            ' The drop y decides EditTradePlan's bDragging argument: fTitleBottom lies one
            ' twentieth of the way from the price-area top toward the volume top. With a price top
            ' of 20 and a volume top of 400 the line is at 39, so a drop at y 30 passes False and
            ' one at y 100 passes True.
            If bEditPosition Then
                fPriceTop = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY + moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fHeight
                fVolumeTop = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY

                fTitleBottom = fPriceTop + ((fVolumeTop - fPriceTop) / 20)
                Call EditTradePlan(mtState.fOrderLevel, fY >= fTitleBottom, False)
                ' Slot 0's price is cleared so the next layout pass does not take it as a pending
                ' edit.
                matTradingChevron(0).fCurrentPrice = 0
            End If

            ' After a finished move the selection reports False.
            mbSelected = mbMovingTradingChevron
            MouseUp = mbSelected

        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
        Finally
            ' Runs even on an exception, so a failed commit leaves no drag flag set here or on
            ' goMouse.
            mbDragging = False
            If goMouse.Dragging Then goMouse.Dragging = False
        End Try

    End Function

    ''' <summary>
    ''' Menu ids are compared in upper case and unknown ids do nothing. Remove and cancel act on
    ''' mtState.nMouseOver, the slot found by the last hover test.
    ''' </summary>
    Private Sub moChevronMenu_Click(ByVal sParentId As String, ByVal sId As String) Handles moChevronMenu.Click
        Dim sName As String
        Dim sMethodName As String = String.Empty

        Try
            sName = UCase(sId)

            If sName = "MNUCONFIGUREVIRTUALS" Then
                Call ConfigureVirtuals()
            ElseIf sName = "MNUCLOSEPOSITION" Then
                Call ClosePosition()
            ElseIf sName = "MNUREMOVESTOP" Then
                Call RemoveStop(mtState.nMouseOver)
            ElseIf sName = "MNUCANCELORDER" Then
                Call CancelOrder(mtState.nMouseOver)
            ElseIf sName = "MNUAPPLYTRADEPLAN" Then
                Call EditTradePlan(0, False, False)
            ElseIf sName = "MNUUNAPPLYTRADEPLAN" Then
                Call UnapplyTradePlan()
            ElseIf sName = "MNUEDITTRADEPLAN" Then
                Call EditTradePlan(0, False, False)
            End If

        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, True)
        End Try

    End Sub

#End Region

#Region " Chevron Initialization "
    ''' <summary>
    ''' Builds the marker layout without drawing, to measure how wide the marker column must be;
    ''' returns 0 when any guard fails. The layout pass grows margins and counters, so they are
    ''' reset at the end.
    ''' </summary>
    Friend Function ChevronAreaWidth() As Integer
        Dim oState As ITradePlan.TypeTradePlanState
        Dim nMaxColumnWidth As Integer
        Dim nColumnWidth As Integer
        Dim nState As Integer
        Dim oChevron As TypeTradingChevron

        If moPicture Is Nothing Then Exit Function
        If moDP Is Nothing OrElse DirectCast(moDP, CNSDPBase).NumRec <= 0 Then Exit Function
        If moTradePlanManager Is Nothing Then Exit Function
        If moOTUtility.Mode = CInt(enuMode.enuModeDashboard) Then Exit Function

        CType(moPicture.GetGraphFont(), stdole.IFont).Clone(moFont)
        moFont.Size = FONT_SIZE

        ' mnHeight is primed here because ClipTradingChevron reads it during the layout pass
        ' below.
        mnHeight = CInt(TextHeight("AB") + (2 * mfOnePixelSizeY))

        oState = moTradePlanManager.TradePlanState(CType(moDP, CNSDPBase), mtState.fOrderLevel)

        ' InitializeChevrons keeps only slots 0 and 1, so the buffers of later slots are freed first.
        If matTradingChevron IsNot Nothing Then
            For nState = 2 To matTradingChevron.Length - 1
                If matTradingChevron(nState).nBuffer <> 0 Then moPicture.DestroyBuffer(matTradingChevron(nState).nBuffer)
            Next
        End If

        Call InitializeChevrons(oState)

        ' For Each yields copies of the structures, which is enough here since nothing is written
        ' back.
        For Each oChevron In matTradingChevron
            With oChevron
                If .bAvailable AndAlso .bPriceBased Then
                    ' nState is reused to hold the marker's body width, afX(3) - afX(0).
                    nState = CInt(.afX(3) - .afX(0))

                    ' A stack of unclipped overlapping markers needs one body width per
                    ' overlap-array entry plus one more; two partners (array length 3 with the
                    ' spare) and a body of 30 give 120.
                    If .anOverlapPairs IsNot Nothing AndAlso .anOverlapPairs.Length > 1 AndAlso (Not .bClipped) Then
                        nColumnWidth = .anOverlapPairs.Length * nState + nState
                    Else
                        ' A single marker needs its body plus its flag text and 8 pixels: entry
                        ' markers measure their FlagPCText, others are measured with "O".
                        If .bAvailable AndAlso .nType <> enuChevronTypes.enuClose Then
                            nColumnWidth = nState
                            If .bEntry Then
                                nColumnWidth = nColumnWidth + CInt(TextWidth(FlagPCText(.nPeriodicity, .nCompression)) + 8 * mfOnePixelSizeX)
                            Else
                                nColumnWidth = nColumnWidth + CInt(TextWidth("O") + 8 * mfOnePixelSizeX)
                            End If
                        End If
                    End If

                    If nColumnWidth > nMaxColumnWidth Then nMaxColumnWidth = nColumnWidth
                End If
            End With
        Next

        ' The measuring pass changed these, so they are cleared as after a Draw.
        mnMaxHeightTop = 0
        mnMaxHeightBottom = 0
        mnNonPriceConditions = 0

        ChevronAreaWidth = nMaxColumnWidth

    End Function

    ''' <summary>
    ''' Sets the drawing state, reads pixel sizes and background, keeps slots 0 and 1, then appends
    ''' plan markers and fulcrum markers in that order, so fulcrum slots follow the plan's slots.
    ''' </summary>
    Private Sub InitializeChevrons(ByVal tStateInfo As ITradePlan.TypeTradePlanState)

        Dim dLastBarDate As Date
        Dim dLastClose As Double
        Dim nRightDate As Integer
        Dim fTitleTop As Single
        Dim fVolumeBase As Single
        Dim fVolumeTop As Single
        Dim fPriceTop As Single
        Dim nDummy As Integer
        Dim bEditPosition As Boolean

        If moPicture Is Nothing Then Exit Sub
        If moDP Is Nothing OrElse DirectCast(moDP, CNSDPBase).NumRec <= 0 Then Exit Sub
        If moTradePlanManager Is Nothing Then Exit Sub

        moPicture.DrawScale = enuScaleTypes.enuScaleDevice
        moPicture.LineStyle = enuLineStyle.genuLineSolid
        moPicture.LineWidth = 1
        mtState.bEditMode = False

        moDataManager.GetLastBarInfo(CType(moDP, CNSDPBase), False, nDummy, dLastBarDate, dLastClose)

        nRightDate = moPicture.RightTBO

        ' Keeps slots 0 and 1 with their prices and clicked marks and drops the rest; on the first
        ' pass this creates both. Both start unavailable until a layout step sets them.
        ReDim Preserve matTradingChevron(0 To 1)
        For nDummy = 0 To matTradingChevron.Length - 1
            matTradingChevron(nDummy).bAvailable = False
        Next

        mnColorBackground = moPicture.BackColor
        mfOnePixelSizeX = moPicture.OnePixelSizeX
        mfOnePixelSizeY = moPicture.OnePixelSizeY

        'we need to know the offsets of the volume graph
        'so we use a generic plot to read the volume top and bottom        
        mbScaleAtLeft = moPicture.PriceScalePosition = enuPriceScalePosition.genuPriceScaleLeft

        ' GetScaleInfo returns the device scale's y origin in fVolumeBase and its height in
        ' fVolumeTop; their sum is converted to a price for fTitleTop.
        moPicture.GetScaleInfo(enuScaleTypes.enuScaleDevice, False, nDummy, fVolumeBase, nDummy, fVolumeTop)

        fPriceTop = fVolumeBase
        fTitleTop = fVolumeBase + fVolumeTop
        CScaling.ConvertCoordinates(moPicture.UserScales(enuScaleTypes.enuScaleDevice), False, 0, fTitleTop, nDummy, fTitleTop)

        'initialize the chevrons
        bEditPosition = matTradingChevron(0).fCurrentPrice <= fTitleTop AndAlso CompareSingles(matTradingChevron(0).fCurrentPrice, 0) <> 0

        ' bEditPosition holds when slot 0 has a non-zero price at or below the title-top price,
        ' which a move of the initial marker leaves behind; it decides whether slot 0 or slot 1
        ' carries the T marker.
        Call InitializeTradingChevrons(bEditPosition, tStateInfo, nRightDate, dLastClose)

        'Now initialize the fulcrum chevrons
        Call InitializeFulcrumChevrons(tStateInfo)

    End Sub

#End Region

#Region " ITradePlanManager interface wrappers "

    ''' <summary>
    ''' With an active plan for the symbol on the default account this edits it at fPrice; otherwise
    ''' it creates a plan at the last bar record with an unknown order action. On failure the
    ''' message is shown only if non-empty, the move is cancelled and the chart is refreshed so
    ''' markers return to the plan's real state.
    ''' </summary>
    Private Sub EditTradePlan(ByVal fPrice As Single, ByVal bDragging As Boolean, ByVal bAddStop As Boolean)

        Dim sErrorMessage As String
        Dim dDate As Date
        Dim dRecord As Double
        Dim nRecord As Integer

        If moPicture Is Nothing Then Exit Sub
        If moDP Is Nothing Then Exit Sub
        If DirectCast(moDP, CNSDPBase).NumRec <= 0 Then Exit Sub

        If moTradePlanManager IsNot Nothing Then
            If moTradePlanManager.HasActiveTradePlan(goBrokerManager.DefaultBroker.DefaultAccount.AccountName, DirectCast(moDP, CNSDPBase).Symbol, DirectCast(moDP, CNSDPBase).Country, DirectCast(moDP, CNSDPBase).Exchange, DirectCast(moDP, CNSDPBase).SymbolType) Then
                If Not moTradePlanManager.EditTradePlan(goBrokerManager.DefaultBroker.DefaultAccount.AccountName, DirectCast(moDP, CNSDPBase), CDbl(fPrice), bAddStop, sErrorMessage) Then
                    If Len(sErrorMessage) > 0 Then
                        MsgBox(sErrorMessage, MsgBoxStyle.Information, TL("Could not edit Trade Plan!"))
                    End If

                    If matTradingChevron.Length > 0 Then
                        matTradingChevron(0).fCurrentPrice = 0
                    End If
                    mbMovingTradingChevron = False
                    mtState.nClicked = -1

                    If moDP IsNot Nothing Then
                        With moDP
                            moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
                        End With
                    End If
                End If
            Else
                ' The last bar record becomes the creation record; the date and close outputs are
                ' not used.
                moDataManager.GetLastBarInfo(CType(moDP, CNSDPBase), False, nRecord, dDate, dRecord)

                If Not moTradePlanManager.CreateTradePlan(DirectCast(moDP, CNSDPBase), nRecord, CDbl(fPrice), IOrder.enuOrderAction.enuOrderActionUnknown, moOTUtility.ProfileName, bDragging, False, sErrorMessage) Then
                    If Len(sErrorMessage) > 0 Then
                        MsgBox(sErrorMessage, MsgBoxStyle.Information, TL("Could not create or edit Trade Plan!"))
                    End If

                    If matTradingChevron.Length > 0 Then matTradingChevron(0).fCurrentPrice = 0
                    mbMovingTradingChevron = False
                    mtState.nClicked = -1

                    If moDP IsNot Nothing Then
                        With moDP
                            moOTUtility.RefreshChart(.Symbol, .Country, .Exchange, .SymbolType)
                        End With
                    End If
                End If
            End If
        Else
            ' With no trade plan manager a broker message is shown instead.
            MsgBox(TL("No broker is connected, please connect to a broker before trying to edit a Trade Plan."), MsgBoxStyle.Information, TL("Could not create or edit Trade Plan!"))
        End If

    End Sub

    ''' <summary>
    ''' Removes the plan for the chart's symbol on the default account; a failure shows the returned
    ''' message when it is non-empty.
    ''' </summary>
    Private Sub UnapplyTradePlan()

        Dim sErrorMessage As String

        If moPicture Is Nothing Then Exit Sub
        If moDP Is Nothing Then Exit Sub
        If DirectCast(moDP, CNSDPBase).NumRec <= 0 Then Exit Sub

        If moTradePlanManager IsNot Nothing Then
            If Not moTradePlanManager.UnapplyTradePlan(goBrokerManager.DefaultBroker.DefaultAccount.AccountName, DirectCast(moDP, CNSDPBase).Symbol, DirectCast(moDP, CNSDPBase).Country, DirectCast(moDP, CNSDPBase).Exchange, DirectCast(moDP, CNSDPBase).SymbolType, sErrorMessage) Then
                If Len(sErrorMessage) > 0 Then
                    MsgBox(sErrorMessage, MsgBoxStyle.Information, TL("Could not unapply trade plan!"))
                End If
            End If
        Else
            MsgBox(TL("No broker is connected, please connect to a broker before trying to unapply a trade plan."), MsgBoxStyle.Information, TL("Could not edit position!"))
        End If

    End Sub

    ''' <summary>
    ''' Called on each pointer move of a drag. Acts only for an unfinished plan that is active or
    ''' being edited, and only for markers tied to a step; the fallback side marker with step -1 is
    ''' skipped.
    ''' </summary>
    Private Sub AdjustOrder(ByVal nIndex As Integer)

        Dim oState As ITradePlan.TypeTradePlanState

        If moPicture Is Nothing Then Exit Sub

        If moTradePlanManager IsNot Nothing Then
            oState = moTradePlanManager.TradePlanState(CType(moDP, CNSDPBase), mtState.fOrderLevel)
            If (Not oState.bCompleted) AndAlso
               (oState.bActive Or oState.bEditMode) AndAlso
               matTradingChevron(nIndex).nStep >= 0 Then

                moTradePlanManager.AdjustOrder(CType(moDP, CNSDPBase), matTradingChevron(nIndex).nStep, _
                    matTradingChevron(nIndex).nCondition, matTradingChevron(nIndex).nOrder, mtState.fOrderLevel, _
                    matTradingChevron(nIndex).bThreshold)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Commits a dropped order at mtState.fOrderLevel under the same conditions as AdjustOrder; a
    ''' failure shows the manager's reason.
    ''' </summary>
    Private Sub ReplaceOrder(ByVal nIndex As Integer)

        Dim sErrorMessage As String
        Dim oState As ITradePlan.TypeTradePlanState

        If moPicture Is Nothing Then Exit Sub

        If moTradePlanManager IsNot Nothing Then
            oState = moTradePlanManager.TradePlanState(CType(moDP, CNSDPBase), mtState.fOrderLevel)
            If (Not oState.bCompleted) AndAlso
             (oState.bActive Or oState.bEditMode) AndAlso
             matTradingChevron(nIndex).nStep >= 0 Then
                If Not moTradePlanManager.ReplaceOrder(CType(moDP, CNSDPBase), matTradingChevron(nIndex).nStep, _
                    matTradingChevron(nIndex).nCondition, matTradingChevron(nIndex).nOrder, mtState.fOrderLevel, _
                    matTradingChevron(nIndex).bThreshold, sErrorMessage) Then
                    If Len(sErrorMessage) > 0 Then
                        MsgBox(TL("Replace order failed for the following reason:") & vbNewLine & TL(sErrorMessage), _
                            MsgBoxStyle.Information, TL("Replace Order Failed"))
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' The busy cursor wraps only the loading of the virtual controls; Finally restores it even
    ''' when loading throws, and the form is shown afterwards.
    ''' </summary>
    Private Sub ConfigureVirtuals()

        Dim colSDKControls As SortedList
        Dim oForm As frmVirtualConfig

        If moPicture Is Nothing Then Exit Sub

        If goMouse IsNot Nothing Then goMouse.Busy()

        Try
            colSDKControls = moOTUtility.GetSDKCollection(IOTUtility.enuSDKCollectionType.enuTypeVirtual)

            oForm = New frmVirtualConfig
            Call oForm.Initialize(colSDKControls, moOTUtility.ActiveChartHandle())
        Finally
            If goMouse IsNot Nothing Then goMouse.Done()
        End Try

        oForm.Show()

    End Sub

    ''' <summary>
    ''' Closes the plan's position on the default account, then clears the interaction state whether
    ''' or not the close succeeded, so no stale levels feed the next state query.
    ''' </summary>
    Private Sub ClosePosition()

        Dim sErrorMessage As String

        If moTradePlanManager IsNot Nothing Then
            If Not moTradePlanManager.CloseTradePlan(goBrokerManager.DefaultBroker.DefaultAccount.AccountName, _
                    DirectCast(moDP, CNSDPBase).Symbol, DirectCast(moDP, CNSDPBase).Country, _
                    DirectCast(moDP, CNSDPBase).Exchange, DirectCast(moDP, CNSDPBase).SymbolType, True, sErrorMessage) Then

                If Len(sErrorMessage) > 0 Then
                    MsgBox(sErrorMessage, MsgBoxStyle.Information, TL("Could not close position!"))
                End If
            End If

            mtState.fOrderLevel = 0
            mtState.fStopLevel = 0
            mtState.nClicked = -1
            mtState.nMouseOver = -1
            mtState.bEditMode = False
        End If

    End Sub

    ''' <summary>
    ''' A virtual with a threshold occupies two linked slots. Whichever of them is dragged, tRemove
    ''' is the main slot and tInitial the threshold slot; without a threshold both are the same
    ''' slot. With the main at 50 and the threshold at 52, dragging the threshold to 53 passes 53 as
    ''' the initial price and 50 as the remove price.
    ''' </summary>
    Private Sub AdjustStop(ByVal nIndex As Integer)

        Dim oState As ITradePlan.TypeTradePlanState
        Dim tInitial As TypeTradingChevron
        Dim tRemove As TypeTradingChevron

        If moPicture Is Nothing Then Exit Sub

        If moTradePlanManager IsNot Nothing Then
            oState = moTradePlanManager.TradePlanState(CType(moDP, CNSDPBase), mtState.fOrderLevel)
            If (Not oState.bCompleted) AndAlso
               (oState.bActive Or oState.bEditMode) Then

                If matTradingChevron(nIndex).bHasThreshold Then
                    tRemove = matTradingChevron(nIndex)
                    tInitial = matTradingChevron(tRemove.nChild)
                ElseIf matTradingChevron(nIndex).bThreshold Then
                    tInitial = matTradingChevron(nIndex)
                    tRemove = matTradingChevron(tInitial.nParent)
                Else
                    tRemove = matTradingChevron(nIndex)
                    tInitial = tRemove
                End If

                moTradePlanManager.AdjustStop(CType(moDP, CNSDPBase), tRemove.nStep, tRemove.nCondition, _
                    tRemove.bHasThreshold, oState.fEntryLevel, tInitial.fCurrentPrice, tRemove.fCurrentPrice)

                'VIR-022 I have removed the level adjustment to keep this a bit simpler,
                'I think the validation will work as well without it...
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same pairing as AdjustStop, but commits the stop; on failure the message is shown when
    ''' present and the move is cancelled.
    ''' </summary>
    Private Sub ReplaceStop(ByVal nIndex As Integer)

        Dim tInitial As TypeTradingChevron
        Dim tRemove As TypeTradingChevron
        Dim oState As ITradePlan.TypeTradePlanState
        Dim bReplaced As Boolean
        Dim sErrText As String

        If moPicture Is Nothing Then Exit Sub

        If moTradePlanManager IsNot Nothing Then
            oState = moTradePlanManager.TradePlanState(CType(moDP, CNSDPBase), mtState.fOrderLevel)
            If (Not oState.bCompleted) AndAlso
               (oState.bActive Or oState.bEditMode) Then

                If matTradingChevron(nIndex).bHasThreshold Then
                    tRemove = matTradingChevron(nIndex)
                    tInitial = matTradingChevron(tRemove.nChild)
                ElseIf matTradingChevron(nIndex).bThreshold Then
                    tInitial = matTradingChevron(nIndex)
                    tRemove = matTradingChevron(tInitial.nParent)
                Else
                    tRemove = matTradingChevron(nIndex)
                    tInitial = tRemove
                End If

                bReplaced = moTradePlanManager.ReplaceStop(DirectCast(moDP, CNSDPBase), tRemove.nStep, _
                            tRemove.nCondition, tRemove.bHasThreshold, oState.fEntryLevel, _
                            tInitial.fCurrentPrice, tRemove.fCurrentPrice, sErrText)
                If Not bReplaced Then
                    If Len(sErrText) > 0 Then
                        MsgBox(sErrText, MsgBoxStyle.Information, TL("Invalid Stop Adjustment"))
                    End If

                    mbMovingTradingChevron = False
                    mtState.nClicked = -1
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' nIndex comes from mtState.nMouseOver through the menu; acts only for an unfinished plan that
    ''' is active or being edited.
    ''' </summary>
    Private Sub CancelOrder(ByVal nIndex As Integer)

        Dim oState As ITradePlan.TypeTradePlanState

        If moPicture Is Nothing Then Exit Sub

        If moTradePlanManager IsNot Nothing Then
            oState = moTradePlanManager.TradePlanState(CType(moDP, CNSDPBase), mtState.fOrderLevel)
            If (Not oState.bCompleted) AndAlso
               (oState.bActive Or oState.bEditMode) Then

                Call moTradePlanManager.CancelOrder(CType(moDP, CNSDPBase), matTradingChevron(nIndex).nStep, _
                    matTradingChevron(nIndex).nCondition, matTradingChevron(nIndex).nOrder)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Same conditions as CancelOrder; removes the condition at the slot's step and condition
    ''' index.
    ''' </summary>
    Private Sub RemoveStop(ByVal nIndex As Integer)

        Dim oState As ITradePlan.TypeTradePlanState

        If moPicture Is Nothing Then Exit Sub

        If moTradePlanManager IsNot Nothing Then
            oState = moTradePlanManager.TradePlanState(CType(moDP, CNSDPBase), mtState.fOrderLevel)
            If (Not oState.bCompleted) AndAlso
               (oState.bActive Or oState.bEditMode) Then

                Call moTradePlanManager.RemoveStop(CType(moDP, CNSDPBase), matTradingChevron(nIndex).nStep, _
                    matTradingChevron(nIndex).nCondition)
            End If
        End If

    End Sub

    ''' <summary>
    ''' For an unfinished plan that is active or being edited this shows the manager's stop details;
    ''' otherwise it falls back to editing the plan at the current order level. Unavailable slots
    ''' are ignored.
    ''' </summary>
    Private Sub ShowStopDetails(ByVal nIndex As Integer)

        Dim oState As ITradePlan.TypeTradePlanState

        If moPicture Is Nothing Then Exit Sub
        If matTradingChevron(nIndex).bAvailable Then
            If moTradePlanManager IsNot Nothing Then
                oState = moTradePlanManager.TradePlanState(CType(moDP, CNSDPBase), mtState.fOrderLevel)
                If (Not oState.bCompleted) AndAlso
                   (oState.bActive Or oState.bEditMode) Then

                    Call moTradePlanManager.ShowStopDetails(CType(moDP, CNSDPBase), matTradingChevron(nIndex).nStep, _
                        matTradingChevron(nIndex).nCondition)
                Else
                    EditTradePlan(mtState.fOrderLevel, mbDragging, False)
                End If
            End If
        End If

    End Sub

#End Region

#Region " Private Functions "

    ''' <summary>
    ''' Starts a move when a chevron is left-clicked and marks it, in mtState.nClicked too, so that
    ''' the redraws during the move keep the mark. Clicking the initial chevron of a
    ''' completed plan first clears that plan so a new one can start. Clicking the close chevron
    ''' closes the position at once and starts no move. While already moving it changes nothing and
    ''' returns True.
    ''' </summary>
    Private Function AdjustTradingChevron(ByVal fX As Single, ByVal fY As Single) As Boolean

        Dim oState As ITradePlan.TypeTradePlanState
        Dim nIndex As Integer
        Dim bNothing As Boolean

        If moPicture Is Nothing Then Exit Function
        If Not mbMovingTradingChevron Then
            ' bUpdate True clears every clicked mark and marks only the slot hit.
            If WithinTradingChevron(fX, fY, True, nIndex, bNothing) Then
                If matTradingChevron(nIndex).nType = enuChevronTypes.enuInitial Then
                    If moTradePlanManager IsNot Nothing And moDP IsNot Nothing Then
                        ' The state is queried with slot 1's price as the order level.
                        oState = moTradePlanManager.TradePlanState(CType(moDP, CNSDPBase), matTradingChevron(1).fCurrentPrice)
                        If oState.bCompleted Then
                            moTradePlanManager.ClearCompletedPlan(oState.sAccountName, DirectCast(moDP, CNSDPBase).Symbol, DirectCast(moDP, CNSDPBase).Country, DirectCast(moDP, CNSDPBase).Exchange, DirectCast(moDP, CNSDPBase).SymbolType)
                        End If
                    End If
                ElseIf matTradingChevron(nIndex).nType = enuChevronTypes.enuClose Then
                    ClosePosition()
                    Return False
                End If
                mbMovingTradingChevron = True
                mtState.nClicked = nIndex
            Else
                mbMovingTradingChevron = False
            End If
        End If

        Return mbMovingTradingChevron

    End Function

    ''' <summary>
    ''' Edits a fulcrum only when the chart's symbol info is found; otherwise nothing happens.
    ''' </summary>
    Private Sub EditFulcrum(ByVal nFulcrumID As Integer)

        Dim oSymbol As INSSymbol

        If moPicture Is Nothing Then Exit Sub
        If moOTUtility.GetSymbolInfo(DirectCast(moDP, CNSDPBase).Symbol, DirectCast(moDP, CNSDPBase).Country, oSymbol) Then
            'Fix #145: Display actual DP when editing fulcrum from a trade plan
            moTradePlanManager.FulcrumManager.EditFulcrum(nFulcrumID, oSymbol, DirectCast(moDP, CNSDPBase), moOTUtility.ProfileName)
        End If

    End Sub

    ''' <summary>
    ''' Hit-tests available price-based markers in slot order and stops at the first hit, so the
    ''' lowest index wins where markers overlap. nClickedIndex is 0 on a miss, not -1, so callers
    ''' check the return value.
    ''' </summary>
    Private Function WithinTradingChevron(ByVal fCurrentX As Single, ByVal fCurrentY As Single, ByVal bUpdate As Boolean, ByRef nClickedIndex As Integer, ByRef bShowMenu As Boolean) As Boolean

        Dim nIndex As Integer = 0
        Dim nChevron As Integer
        Dim bWithinChevron As Boolean = False
        Dim bWithinScale As Boolean = False

        'VIR-006
        nClickedIndex = 0

        If bUpdate Then
            For nChevron = 0 To matTradingChevron.Length - 1
                matTradingChevron(nChevron).bClicked = False
            Next
        End If

        Do While nIndex <= matTradingChevron.Length - 1 And Not bWithinScale
            If (matTradingChevron(nIndex).afX Is Nothing) = False And (matTradingChevron(nIndex).afY Is Nothing) = False And matTradingChevron(nIndex).bPriceBased And matTradingChevron(nIndex).bAvailable Then
                ' The hit box runs from 4 pixels right of the tip to afX(2) and strictly between
                ' afY(4) and afY(2), so the pointed tip is excluded. A polygon with afX 100..130
                ' and afY 194..206 accepts x 104..130 and y 195..205 in whole pixels.
                If (fCurrentX >= matTradingChevron(nIndex).afX(0) + (4 * mfOnePixelSizeX) And fCurrentX <= matTradingChevron(nIndex).afX(2)) And fCurrentY < matTradingChevron(nIndex).afY(2) And fCurrentY > matTradingChevron(nIndex).afY(4) Then
                    bWithinChevron = True
                    bWithinScale = True
                    nClickedIndex = nIndex
                    ' The menu is allowed only for markers without spread symbol info that are not
                    ' fulcrums and whose exchange is unset or matches the chart's trade-period
                    ' exchange, ignoring case.
                    bShowMenu = (Not matTradingChevron(nIndex).tSymbolInfo.HasValue AndAlso Not matTradingChevron(nIndex).bFulcrum) AndAlso ((matTradingChevron(nIndex).sTPExchange Is Nothing) OrElse StrComp(matTradingChevron(nIndex).sTPExchange, moDP.TradePeriodPC.Exchange, vbTextCompare) = 0)

                    If bUpdate Then matTradingChevron(nIndex).bClicked = True
                End If
            End If

            nIndex = nIndex + 1
        Loop

        ' Both flags are set together, so either branch returns whether a marker was hit.
        If mbScaleAtLeft Then
            WithinTradingChevron = bWithinChevron
        Else
            WithinTradingChevron = bWithinScale
        End If

    End Function

    ''' <summary>
    ''' Hover test for the two-point boxes that DrawNonPriceStops assigns to price-less markers; a
    ''' box includes its left and right edges but not its top and bottom.
    ''' </summary>
    Private Function WithinNonPriceStop(ByVal fX As Single, ByVal fY As Single) As Boolean

        Dim nIndex As Integer
        Dim bWithinStop As Boolean

        nIndex = 0
        bWithinStop = False

        Do While nIndex <= matTradingChevron.Length - 1 And Not bWithinStop
            If (matTradingChevron(nIndex).afX Is Nothing) = False And (matTradingChevron(nIndex).afY Is Nothing) = False And Not matTradingChevron(nIndex).bPriceBased Then
                If fX >= matTradingChevron(nIndex).afX(0) And fX <= matTradingChevron(nIndex).afX(1) Then
                    If fY < matTradingChevron(nIndex).afY(1) And fY > matTradingChevron(nIndex).afY(0) Then
                        bWithinStop = True
                    End If
                End If
            End If

            nIndex = nIndex + 1
        Loop

        WithinNonPriceStop = bWithinStop

    End Function

    ''' <summary>
    ''' Draws the vertical step lines for the plan's steps and records their x positions for the
    ''' marker connectors. Each line has two parts, from the title top to a pixel past the bar's low
    ''' and from the volume base to a pixel short of its high, so the bar itself stays clear. Does
    ''' nothing for a plan without steps.
    ''' </summary>
    Private Sub SetStepInfo(ByRef tStateInfo As ITradePlan.TypeTradePlanState, ByVal nTBORightDate As Integer)

        Dim nRecord As Integer
        Dim fX As Single
        Dim fVolumeBase As Single
        Dim fVolumeTop As Single
        Dim fTitleTop As Single
        Dim nDate As Integer
        Dim nPriceYPos As Integer
        Dim fScale As Single
        Dim nColor As Integer

        If moPicture Is Nothing Then Exit Sub
        If moTemplate Is Nothing Then Exit Sub
        If tStateInfo.nNumSteps = 0 Then Exit Sub

        ' One entry more than the step count.
        ReDim matStepRecord(0 To tStateInfo.nNumSteps)

        nColor = CUtility.ReverseColor(moTemplate.GetDisplaySettings().LineColor(CHART_OPTIONS, COLOR_TPMARKERS_BROKERAGE, System.Drawing.Color.White.ToArgb())) Or enuColors.genuBlack

        fTitleTop = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY
        fVolumeBase = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY + moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fHeight

        'First we find the X position of the step markers and draw the line on those positions if not in the last record
        For nRecord = 0 To tStateInfo.nNumSteps - 1
            matStepRecord(nRecord).nRecNum = tStateInfo.anStepRecs(nRecord)
            matStepRecord(nRecord).bLastOrder = nRecord = tStateInfo.nNumSteps - 1
        Next

        ' Steps before the last are placed only when their record exists and is not past the
        ' record at the chart's right edge; records outside the visible area still get fXPos and
        ' bDrawn True, only their line is skipped.
        For nRecord = 0 To tStateInfo.nNumSteps - 2
            If matStepRecord(nRecord).nRecNum >= 0 And matStepRecord(nRecord).nRecNum < CType(moDP, CNSDPBase).NumRec And matStepRecord(nRecord).nRecNum <= moDP.FindRecordByTBO(nTBORightDate) Then
                CScaling.ConvertCoordinates(moPicture.UserScales(enuScaleTypes.enuScaleDevice), True, moDP.TBO(matStepRecord(nRecord).nRecNum), 0, fScale, fX)

                'check that the record is within the picture
                If moPicture.WithinArea(enuScaleTypes.enuScaleDevice, fScale, fTitleTop, False) Then
                    moPicture.Line(0, fScale, fTitleTop, fScale, moPicture.YUserToDev(CType(moDP, CNSDPBase).Low(matStepRecord(nRecord).nRecNum), enuScaleTypes.enuScaleDevice) + mfOnePixelSizeY, nColor)
                    moPicture.Line(0, fScale, fVolumeBase, fScale, moPicture.YUserToDev(CType(moDP, CNSDPBase).High(matStepRecord(nRecord).nRecNum), enuScaleTypes.enuScaleDevice) - mfOnePixelSizeY, nColor)
                End If

                matStepRecord(nRecord).fXPos = fScale
                matStepRecord(nRecord).bDrawn = True
            Else
                matStepRecord(nRecord).bDrawn = False
            End If
        Next

        'I do it outside to consider the case when there is one step only
        'now define the initial record and accomodate the last record at the price of the last order
        If matStepRecord(tStateInfo.nNumSteps - 1).nRecNum >= 0 And matStepRecord(tStateInfo.nNumSteps - 1).nRecNum <= CType(moDP, CNSDPBase).NumRec And matStepRecord(tStateInfo.nNumSteps - 1).nRecNum <= moDP.FindRecordByTBO(nTBORightDate) Then
            ' The last step is handled outside the loop so a single-step plan works: fX becomes
            ' the right-edge x, and fVolumeBase is reused for the scale's x origin.
            CScaling.ConvertCoordinates(moPicture.UserScales(enuScaleTypes.enuScaleDevice), True, moDP.TBO(matStepRecord(tStateInfo.nNumSteps - 1).nRecNum), 0, fScale, fX)
            CScaling.ConvertCoordinates(moPicture.UserScales(enuScaleTypes.enuScaleDevice), True, nTBORightDate, 0, fX, fVolumeTop)
            fVolumeBase = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginX

            ' A last step at or left of the right edge and inside the area gets its line; a step
            ' left of the x origin is pinned to it and counts as drawn, so its connector starts at
            ' the left edge; any other case is not drawn.
            If fX >= fScale And moPicture.WithinArea(enuScaleTypes.enuScaleDevice, fScale, fTitleTop, False) Then
                moPicture.Line(0, fScale, fTitleTop, fScale, moPicture.YUserToDev(CType(moDP, CNSDPBase).Low(matStepRecord(tStateInfo.nNumSteps - 1).nRecNum), enuScaleTypes.enuScaleDevice) + mfOnePixelSizeY, nColor)
                moPicture.Line(0, fScale, fVolumeBase, fScale, moPicture.YUserToDev(CType(moDP, CNSDPBase).High(matStepRecord(tStateInfo.nNumSteps - 1).nRecNum), enuScaleTypes.enuScaleDevice) - mfOnePixelSizeY, nColor)
                matStepRecord(tStateInfo.nNumSteps - 1).bDrawn = True
            Else
                If fScale < fVolumeBase Then
                    fScale = fVolumeBase
                End If
                matStepRecord(tStateInfo.nNumSteps - 1).bDrawn = fScale = fVolumeBase
            End If

            matStepRecord(tStateInfo.nNumSteps - 1).fXPos = fScale
        Else
            matStepRecord(tStateInfo.nNumSteps - 1).bDrawn = False
        End If

    End Sub

    ''' <summary>
    ''' True only when the default account has a plan for the chart's symbol that has started and
    ''' not completed; False while no picture is set.
    ''' </summary>
    Private Function PlanExists() As Boolean

        Dim oPlan As ITradePlan

        If moPicture Is Nothing Then Exit Function

        oPlan = moTradePlanManager.TradePlan(goBrokerManager.DefaultBroker.DefaultAccount.AccountName, _
                DirectCast(moDP, CNSDPBase).Symbol, DirectCast(moDP, CNSDPBase).Country, _
                DirectCast(moDP, CNSDPBase).Exchange, DirectCast(moDP, CNSDPBase).SymbolType)

        If oPlan IsNot Nothing Then
            If oPlan.Started AndAlso Not oPlan.Completed Then
                PlanExists = True
            End If
        End If

    End Function

    ''' <summary>
    ''' Index of the first slot marked clicked, or -1.
    ''' </summary>
    Private Function GetClicked() As Integer
        Dim nIndex As Integer = 0
        Dim nClickIndex As Integer = -1

        Do While nIndex <= matTradingChevron.Length - 1 And nClickIndex < 0
            If matTradingChevron(nIndex).bClicked Then
                nClickIndex = nIndex
            Else
                nClickIndex = -1
            End If

            nIndex = nIndex + 1
        Loop

        GetClicked = nClickIndex
    End Function

    ''' <summary>
    ''' Appends the plan's markers after slots 0 and 1 and picks their colors from the plan state
    ''' and background, using nNotDisplayedColor (-1) for fills and texts treated as not displayed.
    ''' With matching periodicity the full set is laid out; otherwise only a position marker and,
    ''' for a completed plan, the initial marker.
    ''' </summary>
    Private Sub InitializeTradingChevrons(ByVal bInitial As Boolean, _
                                         ByVal tStateInfo As ITradePlan.TypeTradePlanState, _
                                         ByVal nTBORightDate As Integer, _
                                         ByVal dLastClose As Double)

        Dim nOrder As Integer
        Dim nCtrlName As Integer
        Dim nTextColor As Integer
        Dim nChevronColor As Integer
        Dim nInitialColor As Integer
        Dim nGainColor As Integer
        Dim nNeutralColor As Integer
        Dim nPositiveColor As Integer
        Dim nNotDisplayedColor As Integer
        Dim fLevel As Single
        Dim nHorizColor As Integer
        Dim fPrice As Single
        Dim bShow As Boolean
        Dim bInitializeCommonControls As Boolean
        Dim nType As enuChevronTypes
        Dim sText As String

        nChevronColor = &HFF00FFFF
        nInitialColor = &HFFFF6600
        ' Each color choice tests one byte of mnColorBackground and then ORs in the top byte; a
        ' low byte of 200 exceeds 128, so nGainColor becomes 208 Or &HFF000000, while a low byte
        ' of 100 gives 255 Or &HFF000000.
        If (mnColorBackground And 255) > 128 Then
            nGainColor = 208
        Else
            nGainColor = 255
        End If
        nGainColor = nGainColor Or &HFF000000
        If mnColorBackground > 0 Then
            nNeutralColor = &HFF000000
        Else
            nNeutralColor = &HFFCCCCCC
        End If
        If (mnColorBackground And 65280) > 32768 Then
            nPositiveColor = 49152
        Else
            nPositiveColor = 65280
        End If
        nPositiveColor = nPositiveColor Or &HFF000000

        nNotDisplayedColor = -1

        ' Plan content exists when the state has virtuals, orders, a position, or is options only;
        ' it is used only when the plan's account equals the default broker account, compared
        ' case-sensitively. Without it just the T marker is laid out.
        bInitializeCommonControls = Not (tStateInfo.nNumVirtuals <= 0 AndAlso tStateInfo.nNumOrders <= 0 AndAlso Not tStateInfo.bInPosition AndAlso Not tStateInfo.bOptionsOnly)
        bInitializeCommonControls = bInitializeCommonControls AndAlso goBrokerManager.DefaultBroker.DefaultAccount IsNot Nothing AndAlso String.Compare(tStateInfo.sAccountName, goBrokerManager.DefaultBroker.DefaultAccount.AccountName) = 0

        If bInitializeCommonControls Then
            ' The plan's edit mode is copied first; the non-price counter is then added to, and it
            ' feeds the bottom limit of ClipTradingChevron during this layout.
            mtState.bEditMode = tStateInfo.bEditMode

            'VIR-006
            Call CalcNonPriceConditions(tStateInfo)

            ' The full layout needs the chart's periodicity and compression to equal the plan's,
            ' unless the goSecurity check passes.
            If (DirectCast(moDP, CNSDPBase).Periodicity = tStateInfo.nPeriodicity And DirectCast(moDP, CNSDPBase).Compression = tStateInfo.nCompression) OrElse goSecurity.AuthorizedNirvanaInternal() Then

                ' Step lines are drawn before the markers are laid out, filling matStepRecord for
                ' their connectors.
                Call SetStepInfo(tStateInfo, nTBORightDate)

                ' A completed plan without a position fills its side markers with the background
                ' color.
                If tStateInfo.bCompleted And Not tStateInfo.bPosition Then
                    nInitialColor = mnColorBackground Or &HFF000000
                Else
                    ' An active plan without a spread appends the close marker "C"; once past its
                    ' first step the T marker goes into slot 0 or 1 as the comment below
                    ' describes.
                    If tStateInfo.bActive AndAlso Not tStateInfo.bHasSpreadPlan Then
                        ReDim Preserve matTradingChevron(0 To matTradingChevron.Length)
                        Call SetTypeInfo(matTradingChevron.Length - 1, 0, 0, 0, 0, "C", True, enuChevronTypes.enuClose, nInitialColor, nNotDisplayedColor, True, False, False, -1, False, -1, False, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, False)

                        If tStateInfo.nCurrentStep > 0 Then
                            ' When bInitial is False, slot 1 shows the drag chevron at the stored
                            ' order level, slot 0 is hidden and unmarked, and slot 1 stays marked
                            ' clicked while it is the chevron being moved, so its move continues.
                            ' When True, slot 0 keeps its own stored price and the order level is
                            ' cleared.
                            If Not bInitial Then
                                nCtrlName = nInitialColor
                                nTextColor = nNotDisplayedColor
                                nType = enuChevronTypes.enuChevron
                                fLevel = mtState.fOrderLevel
                                ' enuChevron is 1, so nType - 1 addresses slot 0 and nType slot 1.
                                matTradingChevron(nType - 1).bClicked = False
                                matTradingChevron(nType - 1).bAvailable = False
                                matTradingChevron(nType).bClicked = (mtState.nClicked = nType)
                            Else
                                nCtrlName = nChevronColor
                                nTextColor = &HFF000000
                                nType = enuChevronTypes.enuInitial
                                mtState.fOrderLevel = 0
                                fLevel = matTradingChevron(nType).fCurrentPrice
                            End If
                            Call SetTypeInfo(nType, fLevel, 0, 0, 0, "T", True, nType, nCtrlName, nTextColor, True, False, False, -1, False, -1, False, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, False)
                        End If
                    End If

                    ' When the plan is not both active and in position, and has no position, the
                    ' side color becomes the not-displayed value.
                    If Not (tStateInfo.bActive AndAlso tStateInfo.bInPosition) Then
                        'If the Chevron isn't active
                        If (Not (tStateInfo.bPosition)) Then
                            nInitialColor = nNotDisplayedColor
                        End If
                    End If
                End If

                ' The position marker's text color is neutral only when the plan is neither an
                ' open unfinished position nor flagged bPosition.
                If Not ((Not tStateInfo.bCompleted AndAlso tStateInfo.bInPosition) OrElse tStateInfo.bPosition) Then
                    nHorizColor = nNeutralColor
                Else
                    nHorizColor = nNotDisplayedColor
                End If

                ReDim Preserve matTradingChevron(0 To matTradingChevron.Length)
                ' Options-only plans get an "OPT" entry marker at the underlyer level, colored by
                ' whether the plan is completed, open in position, or neither.
                If tStateInfo.bOptionsOnly Then
                    If tStateInfo.bCompleted Then
                        nCtrlName = mnColorBackground Or &HFF000000
                        nTextColor = nNeutralColor
                    ElseIf (tStateInfo.bActive AndAlso tStateInfo.bInPosition) Then
                        nCtrlName = nInitialColor
                        nTextColor = nNotDisplayedColor
                    Else
                        nCtrlName = nNotDisplayedColor
                        nTextColor = nNeutralColor
                    End If
                    ReDim Preserve matTradingChevron(0 To matTradingChevron.Length)
                    Call SetTypeInfo(matTradingChevron.Length - 1, tStateInfo.fUnderlyerLevel, 0, 0, 0, "OPT", True, enuChevronTypes.enuOption, nCtrlName, nTextColor, True, False, False, -1, False, -1, False, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, True)
                ElseIf tStateInfo.bPosition AndAlso Not tStateInfo.bEditMode Then
                    ReDim Preserve matTradingChevron(0 To matTradingChevron.Length)

                    If tStateInfo.bHasSpreadPlan Then
                        sText = "SP"
                    Else
                        If tStateInfo.bPending Then
                            sText = "P"
                        ElseIf tStateInfo.bLong Then
                            sText = "L"
                        Else
                            sText = "S"
                        End If
                    End If

                    Call SetTypeInfo(matTradingChevron.Length - 1, tStateInfo.fUnderlyerLevel, 0, 0, 0, sText, True, enuChevronTypes.enuPosition, nInitialColor, nHorizColor, True, False, False, -1, False, -1, False, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, False)


                    ' Spread position markers keep the spread symbol so a click opens it.
                    If tStateInfo.bHasSpreadPlan Then
                        matTradingChevron(matTradingChevron.Length - 1).tSymbolInfo = tStateInfo.tSymbolInfo
                    End If

                End If

                ' Each virtual gets a slot; one with a positive threshold gets a second "TH" slot
                ' right after it, linked through nParent, nChild and bHasThreshold so AdjustStop
                ' and ReplaceStop treat the pair as one stop.
                For nOrder = 0 To tStateInfo.nNumVirtuals - 1
                    ReDim Preserve matTradingChevron(0 To matTradingChevron.Length)
                    With tStateInfo.atVirtuals(nOrder)
                        If (tStateInfo.bActive Or tStateInfo.bEditMode) AndAlso (Not tStateInfo.bCompleted) Then
                            ' Inside an active or edited unfinished plan, only saved virtuals that
                            ' are active in an active plan get a fill: nGainColor for loss-type
                            ' ones, nPositiveColor otherwise.
                            If tStateInfo.bActive AndAlso .bActive AndAlso .bSaved Then
                                If .bLossType Then
                                    nCtrlName = nGainColor
                                Else
                                    nCtrlName = nPositiveColor
                                End If
                            Else
                                nCtrlName = nNotDisplayedColor
                            End If
                        Else
                            If tStateInfo.bCompleted Then
                                nCtrlName = mnColorBackground Or &HFF000000
                            Else
                                nCtrlName = nNotDisplayedColor
                            End If
                        End If

                        ' For an active virtual of an unfinished plan the text takes &HFF000000
                        ' when the fill is positive or not displayed, and the not-displayed value
                        ' otherwise; other virtuals use neutral text.
                        If Not tStateInfo.bCompleted AndAlso .bActive Then
                            If nCtrlName > 0 Or nCtrlName = nNotDisplayedColor Then
                                nTextColor = &HFF000000
                            Else
                                nTextColor = nNotDisplayedColor
                            End If
                        Else
                            nTextColor = nNeutralColor
                        End If
                        Call SetTypeInfo(matTradingChevron.Length - 1, .fCurrentLevel, .nStepIndex, .nConditionIndex, -1, .sAbbreviation, .bPriceBased, enuChevronTypes.enuVirtual, nCtrlName, nTextColor, True, False, .bHasOrderTie, -1, False, -1, .bHideFlag, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, False)

                        ' The threshold slot's parent is the virtual just added, at Length - 2,
                        ' and that virtual is linked back to it.
                        If .fCurrentThreshold > 0 Then
                            ReDim Preserve matTradingChevron(0 To matTradingChevron.Length)
                            Call SetTypeInfo(matTradingChevron.Length - 1, .fCurrentThreshold, .nStepIndex, .nConditionIndex, -1, "TH", .bPriceBased, enuChevronTypes.enuVirtual, nCtrlName, nTextColor, True, True, False, matTradingChevron.Length - 2, False, -1, False, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, False)
                            matTradingChevron(matTradingChevron.Length - 2).bHasThreshold = True
                            matTradingChevron(matTradingChevron.Length - 2).nChild = matTradingChevron.Length - 1
                        End If
                    End With
                Next

                ' Each order gets a slot at its limit level for limit orders, else at its stop
                ' level; submitted orders of an active plan in position are filled by kind: entry,
                ' stop, limit, or the entry color by default.
                For nOrder = 0 To tStateInfo.nNumOrders - 1
                    ReDim Preserve matTradingChevron(0 To matTradingChevron.Length)
                    With tStateInfo.atOrders(nOrder)
                        If tStateInfo.bActive AndAlso Not tStateInfo.bCompleted Then
                            If tStateInfo.bInPosition AndAlso .bSubmitted Then
                                If .bEntry Then
                                    nCtrlName = nInitialColor
                                ElseIf COrderUtils.IsStopOrder(.nOrderType) Then
                                    nCtrlName = nGainColor
                                ElseIf COrderUtils.IsLimitOrder(.nOrderType) Then
                                    nCtrlName = nPositiveColor
                                Else
                                    nCtrlName = nInitialColor 'just chose this control name, just to default to it, it will not be displayed if type is not covered
                                End If
                            Else
                                nCtrlName = nNotDisplayedColor
                            End If
                        Else
                            If tStateInfo.bCompleted Then
                                nCtrlName = mnColorBackground Or &HFF000000
                            Else
                                nCtrlName = nNotDisplayedColor
                            End If
                        End If

                        ' Text is neutral unless the order is submitted in an unfinished plan and
                        ' has a fill.
                        If (Not tStateInfo.bCompleted) AndAlso .bSubmitted Then
                            If nCtrlName = nNotDisplayedColor Then
                                nTextColor = nNeutralColor
                            Else
                                nTextColor = nNotDisplayedColor
                            End If
                        Else
                            nTextColor = nNeutralColor
                        End If

                        If COrderUtils.IsLimitOrder(.nOrderType) Then
                            fPrice = .fLimitLevel
                        Else
                            fPrice = .fStopLevel
                        End If

                        ' Entry orders of an active plan outside edit mode and without a position
                        ' show the side, "L" or "S"; every other order shows its abbreviation.
                        If tStateInfo.bEditMode OrElse tStateInfo.bPosition OrElse Not tStateInfo.bActive OrElse Not .bEntry Then
                            sText = .sAbbreviation
                        Else
                            sText = TIIf(tStateInfo.bLong, "L", "S")
                        End If

                        ' bShow records that at least one entry order was laid out, which
                        ' suppresses the fallback side marker below.
                        If bShow OrElse .bEntry Then bShow = True

                        ' The last argument marks the slot as an entry marker only for the entry
                        ' order of an active plan outside edit mode, which gives it the
                        ' periodicity flag.
                        Call SetTypeInfo(matTradingChevron.Length - 1, fPrice, .nStepIndex, .nConditionIndex, .nOrderIndex, sText, .bPriceBased, enuChevronTypes.enuOrder, nCtrlName, nTextColor, True, False, False, -1, False, -1, False, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, tStateInfo.bActive AndAlso .bEntry AndAlso Not tStateInfo.bEditMode)

                        ' An unfilled contingent algo order gets a second "ST" slot at its stop
                        ' level, laid out as a threshold slot whose parent is the order slot.
                        If .nOrderType = IOrder.enuOrderType.genuOrderContingentAlgo AndAlso Not .bFilled Then
                            ReDim Preserve matTradingChevron(0 To matTradingChevron.Length)
                            Call SetTypeInfo(matTradingChevron.Length - 1, .fStopLevel, .nStepIndex, .nConditionIndex, .nOrderIndex, "ST", .bPriceBased, enuChevronTypes.enuOrder, nCtrlName, nTextColor, True, True, False, matTradingChevron.Length - 2, False, -1, False, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, False)
                        End If
                    End With
                Next


                ' With a completed plan or a position, and no options-only plan, position marker
                ' or entry order, a fallback "L" or "S" order marker is added at the underlyer
                ' level; its step -1 keeps AdjustOrder and ReplaceOrder from acting on it.
                If tStateInfo.bCompleted OrElse tStateInfo.bInPosition Then
                    If Not tStateInfo.bOptionsOnly AndAlso Not tStateInfo.bPosition AndAlso Not bShow Then
                        If tStateInfo.bCompleted Then
                            nCtrlName = mnColorBackground Or &HFF000000
                            nTextColor = nNeutralColor
                        ElseIf tStateInfo.bActive AndAlso tStateInfo.bInPosition Then
                            nCtrlName = nInitialColor
                            nTextColor = nNotDisplayedColor
                        Else
                            nCtrlName = nNotDisplayedColor
                            nTextColor = nNeutralColor
                        End If

                        If tStateInfo.bLong Then
                            sText = "L"
                        Else
                            sText = "S"
                        End If

                        ReDim Preserve matTradingChevron(0 To matTradingChevron.Length)
                        Call SetTypeInfo(matTradingChevron.Length - 1, tStateInfo.fUnderlyerLevel, -1, -1, -1, sText, True, enuChevronTypes.enuOrder, nCtrlName, nTextColor, True, False, False, -1, False, -1, False, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, True)
                    End If
                End If

                ' A completed plan without a position puts the initial marker back into slot 0,
                ' using the price held in slot nType, which is enuInitial unless the T-marker
                ' branch above set it.
                If tStateInfo.bCompleted And Not tStateInfo.bPosition Then
                    Call SetTypeInfo(0, matTradingChevron(nType).fCurrentPrice, 0, 0, 0, "T", True, enuChevronTypes.enuInitial, nChevronColor, nNeutralColor, True, False, False, -1, False, -1, False, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, False)
                End If
            Else
                ' Periodicity differs: no slot is appended, so the position marker is written into
                ' the current last slot, slot 1 here; its price falls back to the last close when
                ' the underlyer level is not positive.
                If tStateInfo.bInPosition Then
                    If tStateInfo.bLong Then
                        sText = "L"
                    Else
                        sText = "S"
                    End If

                    If tStateInfo.bCompleted Then
                        nCtrlName = mnColorBackground Or &HFF000000
                        nTextColor = nNeutralColor
                    ElseIf tStateInfo.bActive And tStateInfo.bInPosition Then
                        nCtrlName = nInitialColor
                        nTextColor = nNotDisplayedColor
                    Else
                        nCtrlName = nNotDisplayedColor
                        nTextColor = nNeutralColor
                    End If

                    Call SetTypeInfo(matTradingChevron.Length - 1, _
                        TIIf(tStateInfo.fUnderlyerLevel > 0, tStateInfo.fUnderlyerLevel, CSng(dLastClose)), 0, 0, 0, _
                        sText, True, enuChevronTypes.enuPosition, nCtrlName, nTextColor, True, False, False, -1, False, -1, False, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, True)
                End If

                If tStateInfo.bCompleted Then
                    Call SetTypeInfo(0, matTradingChevron(nType).fCurrentPrice, 0, 0, 0, " T", True, enuChevronTypes.enuInitial, nChevronColor, nNeutralColor, True, False, False, -1, False, -1, False, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, False)
                End If
            End If
        ElseIf Not bInitializeCommonControls Then
            sText = "T"
            If Not bInitial Then
                nCtrlName = nInitialColor
                nTextColor = nNotDisplayedColor
                nType = enuChevronTypes.enuChevron
                fLevel = mtState.fOrderLevel
                matTradingChevron(nType - 1).bClicked = False
                matTradingChevron(nType - 1).bAvailable = False
                matTradingChevron(nType).bClicked = (mtState.nClicked = nType)
            Else
                nCtrlName = nChevronColor
                nTextColor = &HFF000000
                nType = enuChevronTypes.enuInitial
                mtState.fOrderLevel = 0
                fLevel = matTradingChevron(nType).fCurrentPrice
            End If
            Call SetTypeInfo(nType, fLevel, 0, 0, 0, sText, True, nType, nCtrlName, nTextColor, True, False, False, -1, False, -1, False, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, False)
        ElseIf Not bInitializeCommonControls AndAlso Not tStateInfo.bEditMode Then
            Call SetTypeInfo(0, matTradingChevron(nType).fCurrentPrice, 0, 0, 0, " T", True, enuChevronTypes.enuInitial, nChevronColor, nNotDisplayedColor, True, False, False, -1, False, -1, False, tStateInfo.nPeriodicity, tStateInfo.nCompression, tStateInfo.sTPExchange, False)
        End If

    End Sub

    ''' <summary>
    ''' Appends one marker per fulcrum, or two, upper level first, when it trades both ways. Fulcrum
    ''' markers use enuChevron with bFulcrum set and carry the fulcrum's own periodicity,
    ''' compression and ID for MouseUp.
    ''' </summary>
    Private Sub InitializeFulcrumChevrons(ByVal tStateInfo As ITradePlan.TypeTradePlanState)

        Dim nFill As Integer
        Dim nNeutral As Integer
        Dim nWhite As Integer
        Dim nBlue As Integer
        Dim nOrange As Integer
        Dim nFulcNum As Integer
        Dim nFillColor As Integer
        Dim nTextColor As Integer
        Dim nFillLossColor As Integer
        Dim nLossTextColor As Integer
        Dim nPriceZoneColor As Integer
        Dim msFulcrumText As String

        ' No fulcrums: nothing is appended.
        If tStateInfo.nNumFulcrums <= 0 Then Exit Sub

        nFill = &HFF00FFFF

        nBlue = &HFFFF6600

        If (mnColorBackground And 255) > 128 Then
            nNeutral = 208
        Else
            nNeutral = 255
        End If
        nNeutral = nNeutral Or &HFF000000

        If mnColorBackground > 0 Then
            nWhite = 0
        Else
            nWhite = &HFFFFFF
        End If
        nWhite = nWhite Or &HFF000000

        If (mnColorBackground And 65280) > 32768 Then
            nOrange = 49152
        Else
            nOrange = 65280
        End If
        nOrange = nOrange Or &HFF000000

        nPriceZoneColor = -1

        For nFulcNum = 0 To tStateInfo.nNumFulcrums - 1
            ReDim Preserve matTradingChevron(0 To matTradingChevron.Length)

            With tStateInfo.atFulcrums(nFulcNum)
                ' Label "F" when the fulcrum's periodicity and compression match the chart,
                ' otherwise "F-" followed by its FlagPCText, as for a weekly fulcrum with
                ' compression 2 on a daily chart.
                If CType(moDP, CNSDPBase).Periodicity = .nPeriodicity AndAlso _
                   CType(moDP, CNSDPBase).Compression = .nCompression Then
                    msFulcrumText = "F"
                Else
                    msFulcrumText = "F-" & FlagPCText(.nPeriodicity, .nCompression)
                End If

                'first, set up the fill and text color of the fulcrum
                If .bArmed Then
                    ' Armed fulcrums color the sides they are armed for: both sides get nOrange
                    ' above and nNeutral below, above-only colors just the upper marker, any other
                    ' armed condition just the lower one. Unarmed ones use nBlue on both while
                    ' being edited, otherwise nPriceZoneColor (-1).
                    If .nArmedCondition = IFulcrum.enuFulcrumTradeCondition.genuFulcTradeCondBoth Then
                        nFillColor = nOrange
                        nTextColor = nPriceZoneColor
                        nFillLossColor = nNeutral
                        nLossTextColor = nPriceZoneColor
                    ElseIf .nArmedCondition = IFulcrum.enuFulcrumTradeCondition.genuFulcTradeCondAbove Then
                        nFillColor = nOrange
                        nTextColor = nPriceZoneColor
                        nFillLossColor = nPriceZoneColor
                        nLossTextColor = nWhite
                    Else
                        nFillLossColor = nNeutral
                        nLossTextColor = nPriceZoneColor
                        nFillColor = nPriceZoneColor
                        nTextColor = nWhite
                    End If
                Else
                    If .bEditing Then
                        nFillColor = nBlue
                        nTextColor = nPriceZoneColor
                        nFillLossColor = nBlue
                        nLossTextColor = nPriceZoneColor
                    Else
                        nFillColor = nPriceZoneColor
                        nTextColor = nWhite
                        nFillLossColor = nPriceZoneColor
                        nLossTextColor = nWhite
                    End If
                End If

                'now draw the trading chevrons
                If .nTradeCondition = IFulcrum.enuFulcrumTradeCondition.genuFulcTradeCondBoth Then
                    ' A fulcrum whose condition is none of the three leaves its appended slot
                    ' unset and unavailable, so it is never drawn.
                    Call SetTypeInfo(matTradingChevron.Length - 1, .fUpperTradingLevel, 0, 0, 0, msFulcrumText, True, enuChevronTypes.enuChevron, nFillColor, nTextColor, True, False, False, -1, True, .nID, False, .nPeriodicity, .nCompression, tStateInfo.sTPExchange, False)
                    ReDim Preserve matTradingChevron(0 To matTradingChevron.Length)
                    Call SetTypeInfo(matTradingChevron.Length - 1, .fLowerTradingLevel, 0, 0, 0, msFulcrumText, True, enuChevronTypes.enuChevron, nFillLossColor, nLossTextColor, True, False, False, -1, True, .nID, False, .nPeriodicity, .nCompression, tStateInfo.sTPExchange, False)
                ElseIf .nTradeCondition = IFulcrum.enuFulcrumTradeCondition.genuFulcTradeCondAbove Then
                    Call SetTypeInfo(matTradingChevron.Length - 1, .fUpperTradingLevel, 0, 0, 0, msFulcrumText, True, enuChevronTypes.enuChevron, nFillColor, nTextColor, True, False, False, -1, True, .nID, False, .nPeriodicity, .nCompression, tStateInfo.sTPExchange, False)
                ElseIf .nTradeCondition = IFulcrum.enuFulcrumTradeCondition.genuFulcTradeCondBelow Then
                    Call SetTypeInfo(matTradingChevron.Length - 1, .fLowerTradingLevel, 0, 0, 0, msFulcrumText, True, enuChevronTypes.enuChevron, nFillLossColor, nLossTextColor, True, False, False, -1, True, .nID, False, .nPeriodicity, .nCompression, tStateInfo.sTPExchange, False)
                End If
            End With
        Next

    End Sub

    ''' <summary>
    ''' Adds the number of price-less virtuals and orders to mnNonPriceConditions without resetting
    ''' it; the drawing pass resets it afterwards.
    ''' </summary>
    Private Sub CalcNonPriceConditions(ByRef tStateInfo As ITradePlan.TypeTradePlanState)

        Dim nVirtual As Integer
        Dim nOrder As Integer

        For nVirtual = 0 To tStateInfo.nNumVirtuals - 1
            If Not tStateInfo.atVirtuals(nVirtual).bPriceBased Then mnNonPriceConditions = mnNonPriceConditions + 1
        Next
        For nOrder = 0 To tStateInfo.nNumOrders - 1
            If Not tStateInfo.atOrders(nOrder).bPriceBased Then mnNonPriceConditions = mnNonPriceConditions + 1
        Next

    End Sub

    ''' <summary>
    ''' Places and renders every marker. The first loop copies overlap lists down the array, pins
    ''' each stacked marker to the y of its lowest-index partner and shifts it right by one body
    ''' width per overlap; the second loop renders from the last slot to slot 0 and collects the
    ''' price-less slots for DrawNonPriceStops.
    ''' </summary>
    Private Sub DrawChevronsIntoBuffers(ByRef tStateInfo As ITradePlan.TypeTradePlanState)

        Dim nList() As Integer
        Dim nType As Integer
        Dim nTypeOverlap As Integer
        Dim nNamePos As Integer
        Dim nWidthFactor As Integer
        Dim fX As Single
        Dim fPriceTop As Single
        Dim fVolumeTop As Single
        Dim fVolumeBase As Single
        Dim bClippedTop As Boolean
        Dim bClippedBottom As Boolean
        Dim bArrowUp As Boolean
        Dim bArrowDown As Boolean

        ' x origin of the even-pixels scale plus 3 pixels: the left edge of the marker column.
        fX = moPicture.UserScales(enuScaleTypes.enuScaleEvenPixels).tDevScale.fOriginX + (3 * mfOnePixelSizeX)

        fVolumeBase = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY
        fPriceTop = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY + moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fHeight

        Call MergeOverlapList()

        'First find overlapping chevrons to adjust the size of the vertical line for highest
        'and lowest chevron coordinates for that overlap
        For nType = 0 To matTradingChevron.Length - 1
            ' Initial and close markers keep the y set by SetTradingChevron; they only get clipped
            ' and re-laid out below.
            If matTradingChevron(nType).bAvailable And matTradingChevron(nType).bPriceBased Then
                If matTradingChevron(nType).nType <> enuChevronTypes.enuInitial AndAlso matTradingChevron(nType).nType <> enuChevronTypes.enuClose Then
                    ' True picks the smallest index among this slot and its partners, so every
                    ' marker of a stack takes the same y.
                    nTypeOverlap = HighestOrLowestOverlap(nType, True)
                    matTradingChevron(nType).fPriceDev2 = ClipTradingChevron(matTradingChevron(nTypeOverlap).fPriceDev2, fPriceTop, fVolumeBase, bClippedTop, bClippedBottom)
                    If bClippedTop Then
                        'DAT-278 make mnMaxHeight relate correctly to the picture height
                        If (mnMaxHeightTop > 3 * matTradingChevron(nType).nRepeat * mfOnePixelSizeY) Then
                            ' Each margin becomes the larger of its value and 3 pixels per
                            ' overlap; 2 overlaps with a pixel size of 1 give at least 6.
                            mnMaxHeightTop = CInt(mnMaxHeightTop)
                        Else
                            mnMaxHeightTop = CInt(3 * matTradingChevron(nType).nRepeat * mfOnePixelSizeY)
                        End If
                    ElseIf bClippedBottom Then
                        'DAT-278 make mnMaxHeight relate correctly to the picture height
                        If (mnMaxHeightBottom > 3 * matTradingChevron(nType).nRepeat * mfOnePixelSizeY) Then
                            mnMaxHeightBottom = CInt(mnMaxHeightBottom)
                        Else
                            mnMaxHeightBottom = CInt(3 * matTradingChevron(nType).nRepeat * mfOnePixelSizeY)
                        End If
                    End If
                End If

                ' Clipped again with the possibly grown margins before the polygon is rebuilt.
                matTradingChevron(nType).fPriceDev2 = ClipTradingChevron(matTradingChevron(nType).fPriceDev2, fPriceTop, fVolumeBase, bClippedTop, bClippedBottom)

                ' A body width of 30 and an nRepeat of 2 shift the marker 60 to the right.
                nWidthFactor = mnWidth * matTradingChevron(nType).nRepeat

                Call SetPolygon(fX + nWidthFactor, matTradingChevron(nType).fPriceDev2, nType, 0)
            End If
        Next

        'Worry about the rest
        For nType = matTradingChevron.Length - 1 To 0 Step -1
            ' Slots are rendered from the last down to slot 0; the arrow flags are shared across
            ' these calls, so each edge arrow is drawn at most once per pass.
            If matTradingChevron(nType).bPriceBased Then
                Call DrawTradingChevron(nType, tStateInfo, bArrowUp, bArrowDown)
                ' Reset so slots 0 and 1, which survive the next rebuild, start with no overlaps.
                matTradingChevron(nType).nRepeat = 0
                ' The hovered marker also gets a price tip, except initial, close and clipped
                ' markers.
                If mtState.nMouseOver = nType Then
                    If matTradingChevron(nType).nType <> enuChevronTypes.enuInitial AndAlso matTradingChevron(nType).nType <> enuChevronTypes.enuClose AndAlso Not matTradingChevron(nType).bClipped Then Call DrawPrice(nType)
                End If
            Else
                ' Price-less slots are listed from the highest index down.
                If matTradingChevron(nType).nType <> enuChevronTypes.enuInitial AndAlso matTradingChevron(nType).nType <> enuChevronTypes.enuClose Then
                    If nList Is Nothing Then
                        ReDim nList(0 To 0)
                    Else
                        ReDim Preserve nList(0 To nList.Length)
                    End If
                    nList(nList.Length - 1) = nType
                End If
            End If
        Next

        ' Boxes are drawn only when both the counter and the list have entries; otherwise the
        ' counter is reset here instead of in DrawNonPriceStops.
        If mnNonPriceConditions > 0 AndAlso nList IsNot Nothing Then
            Call DrawNonPriceStops(nList)
        Else
            mnNonPriceConditions = 0
        End If

    End Sub

    ''' <summary>
    ''' Writes one slot, which the caller must already have allocated, and lays out its polygon,
    ''' stacking, label and colors. nParent is kept only for threshold slots; bHasThreshold and
    ''' nChild are reset, so callers set them after this call.
    ''' </summary>
    Private Sub SetTypeInfo(ByVal nCount As Integer, ByVal fPrice As Single, ByVal nStep As Integer, ByVal nCondition As Integer, ByVal nOrder As Integer, ByVal sText As String, ByVal bPriceBased As Boolean, ByVal nType As enuChevronTypes, ByVal nFillColor As Integer, ByVal nTextColor As Integer, ByVal bAvailable As Boolean, ByVal bThreshold As Boolean, ByVal bHasOrderTie As Boolean, ByVal nParent As Integer, ByVal bFulcrum As Boolean, ByVal nFulcrumID As Integer, ByVal bHideFlag As Boolean, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal sTPExchange As String, ByVal bEntry As Boolean)

        Dim fPriceDev As Single
        Dim fPriceDev1 As Single
        Dim nPriceYPos As Integer
        Dim fX As Single
        Dim fVolumeBase As Single
        Dim fVolumeTop As Single
        Dim fPriceTop As Single
        Dim fDummy As Single
        Dim bClippedTop As Boolean
        Dim bClippedBottom As Boolean

        ' Shrinks the overlap list to its single spare entry, clearing the overlaps of an earlier
        ' pass.
        ReDim Preserve matTradingChevron(nCount).anOverlapPairs(0 To 0)

        fX = moPicture.UserScales(enuScaleTypes.enuScaleEvenPixels).tDevScale.fOriginX + (3 * mfOnePixelSizeX)

        fVolumeBase = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY
        fPriceTop = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY + moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fHeight

        ' Converts the price to a device y on the even-pixels scale; bClipped is set when that y
        ' is past either limit.
        CScaling.ConvertCoordinates(moPicture.UserScales(enuScaleTypes.enuScaleEvenPixels), True, 0, fPrice, fDummy, fPriceDev)
        ClipTradingChevron(fPriceDev, fPriceTop, fVolumeBase, bClippedBottom, bClippedTop)

        matTradingChevron(nCount).bAvailable = bAvailable
        matTradingChevron(nCount).bClipped = bClippedBottom Or bClippedTop
        matTradingChevron(nCount).fCurrentPrice = fPrice
        matTradingChevron(nCount).bPriceBased = bPriceBased
        matTradingChevron(nCount).bHideFlag = bHideFlag
        matTradingChevron(nCount).bThreshold = bThreshold
        matTradingChevron(nCount).bHasOrderTie = bHasOrderTie
        matTradingChevron(nCount).nType = nType
        matTradingChevron(nCount).nStep = nStep
        matTradingChevron(nCount).nCondition = nCondition
        matTradingChevron(nCount).nOrder = nOrder
        If matTradingChevron(nCount).bThreshold Then
            matTradingChevron(nCount).nParent = nParent
        Else
            matTradingChevron(nCount).nParent = -1
        End If

        ' Keeps the clicked mark on a rebuilt virtual or order slot that is being moved; slots 0
        ' and 1 are re-marked by the caller.
        If nCount = mtState.nClicked And (nType = enuChevronTypes.enuVirtual Or nType = enuChevronTypes.enuOrder) Then
            matTradingChevron(nCount).bClicked = True
        End If

        ' Initial and close markers get their y from SetTradingChevron instead.
        If matTradingChevron(nCount).nType <> enuChevronTypes.enuInitial AndAlso matTradingChevron(nCount).nType <> enuChevronTypes.enuClose Then
            matTradingChevron(nCount).fPriceDev2 = fPriceDev
        End If
        matTradingChevron(nCount).bFulcrum = bFulcrum
        matTradingChevron(nCount).nFulcrumID = nFulcrumID
        matTradingChevron(nCount).nPeriodicity = nPeriodicity
        matTradingChevron(nCount).nCompression = nCompression
        matTradingChevron(nCount).sTPExchange = sTPExchange
        matTradingChevron(nCount).bEntry = bEntry

        matTradingChevron(nCount).bHasThreshold = False
        matTradingChevron(nCount).nChild = -1

        ' The polygon is built before SetTradingChevron because the overlap check there compares
        ' this slot's afY with other slots.
        If bPriceBased Then Call SetPolygon(fX, fPriceDev, nCount, 0)
        Call SetTradingChevron(nCount, fPrice, sText, nFillColor, nTextColor)

    End Sub

    ''' <summary>
    ''' Lays out the five-point polygon with its tip at fX and fPriceDev, setting mnWidth and
    ''' mnHeight as side effects. With fX 100, pixel sizes of 1, body width 30, height 12, y 200 and
    ''' nCount 0, afX is 100, 104, 130, 130, 104 and afY is 200, 206, 206, 194, 194; values are
    ''' truncated toward zero.
    ''' </summary>
    Private Sub SetPolygon(ByVal fX As Single, ByVal fPriceDev As Single, ByVal nIndex As Integer, ByVal nCount As Integer)

        Dim afXs(0 To CHEVRON_POINTS) As Single
        Dim afYs(0 To CHEVRON_POINTS) As Single
        Dim nHeight As Integer
        Dim nGap As Integer
        Dim sPC As String

        ' Position and fulcrum markers with labels longer than three characters get sPC "A"; only
        ' position markers widen their body by its width.
        If (matTradingChevron(nIndex).nType = enuChevronTypes.enuPosition) Or matTradingChevron(nIndex).bFulcrum Then
            If Len(matTradingChevron(nIndex).sLabel) > Len("L-D") Then
                sPC = "A"
            Else
                sPC = ""
            End If
        End If

        If matTradingChevron(nIndex).nType = enuChevronTypes.enuPosition Then
            nGap = TextWidth(sPC)
        Else
            nGap = 0
        End If

        'min width is wide: e.g. 6P" <- (sChevron) +" S-D" <- (PositionID-D) 
        mnWidth = TextWidth("ABC") + (4 * mfOnePixelSizeX)

        ' Text height plus 2 pixels; this overwrites mnHeight.
        nHeight = TextHeight("AB") + (2 * mfOnePixelSizeY)
        mnHeight = nHeight

        ReDim matTradingChevron(nIndex).afX(0 To CHEVRON_POINTS - 1)
        ReDim matTradingChevron(nIndex).afY(0 To CHEVRON_POINTS - 1)

        ' The close marker is a plain rectangle 5 pixels narrower than the body, from fX to fX +
        ' mnWidth - 5 pixels.
        If matTradingChevron(nIndex).nType = enuChevronTypes.enuClose Then
            matTradingChevron(nIndex).afX(0) = Fix(fX)
            matTradingChevron(nIndex).afX(1) = Fix(fX)
            matTradingChevron(nIndex).afX(2) = Fix(fX + mnWidth - (5 * mfOnePixelSizeX))
            matTradingChevron(nIndex).afX(3) = Fix(fX + mnWidth - (5 * mfOnePixelSizeX))
            matTradingChevron(nIndex).afX(4) = Fix(fX)
        Else
            matTradingChevron(nIndex).afX(0) = Fix(fX)
            matTradingChevron(nIndex).afX(1) = Fix(fX + (4 * mfOnePixelSizeX))
            matTradingChevron(nIndex).afX(2) = Fix(fX + mnWidth + nGap + (3 * mfOnePixelSizeX * nCount))
            matTradingChevron(nIndex).afX(3) = Fix(fX + mnWidth + nGap + (3 * mfOnePixelSizeX * nCount))
            matTradingChevron(nIndex).afX(4) = Fix(fX + (4 * mfOnePixelSizeX))
        End If

        ' nCount would widen the shape by 3 pixels per count in x and y; the calls here pass 0.
        matTradingChevron(nIndex).afY(0) = Fix(fPriceDev)
        matTradingChevron(nIndex).afY(1) = Fix(CSng(fPriceDev + (nHeight / 2) + (3 * mfOnePixelSizeY * nCount)))
        matTradingChevron(nIndex).afY(2) = Fix(CSng(fPriceDev + (nHeight / 2) + (3 * mfOnePixelSizeY * nCount)))
        matTradingChevron(nIndex).afY(3) = Fix(CSng(fPriceDev - (nHeight / 2) - (3 * mfOnePixelSizeY * nCount)))
        matTradingChevron(nIndex).afY(4) = Fix(CSng(fPriceDev - (nHeight / 2) - (3 * mfOnePixelSizeY * nCount)))

    End Sub

    ''' <summary>
    ''' Computes fPriceDev2 and stores the label and colors. Initial and close markers get a set y
    ''' near the top of the price area; other price markers take the clipped y of their price and,
    ''' when overlaps are found, are clipped again since the overlap check may have grown the
    ''' margins.
    ''' </summary>
    Private Sub SetTradingChevron(ByVal nIndex As Integer, ByVal fCurrentPrice As Single, ByVal sCurrentText As String, ByVal nCtrlColor As Integer, ByVal nTextColor As Integer)

        Dim nNewColor As Integer = 0
        Dim fPrice As Single
        Dim fPriceDev As Single
        Dim fVolumeBase As Single
        Dim fVolumeTop As Single
        Dim fPriceTop As Single
        Dim sPosition As String
        Dim fX As Single
        Dim nPriceYPos As Integer
        Dim fScale As Single
        Dim fDummy As Single
        Dim bClippedTop As Boolean
        Dim bClippedBottom As Boolean
        Dim bFound As Boolean
        Dim nDummy As Integer
        Dim nCreatedCtrl As Integer
        Dim nType As enuChevronTypes

        fX = moPicture.UserScales(enuScaleTypes.enuScaleEvenPixels).tDevScale.fOriginX + (3 * mfOnePixelSizeX)

        fVolumeBase = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY
        fPriceTop = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY + moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fHeight

        ' mnHeight is set to the plain text height here, which the following clip calls read.
        mnHeight = TextHeight("AB")

        nType = matTradingChevron(nIndex).nType

        If matTradingChevron(nIndex).bPriceBased Then
            If nType = enuChevronTypes.enuInitial Then
                fVolumeTop = fPriceTop
                fPriceDev = CSng(fVolumeTop - (mnHeight / 2)) + (4 * mfOnePixelSizeY)
                matTradingChevron(nIndex).fPriceDev2 = fPriceDev
            ElseIf nType = enuChevronTypes.enuClose Then
                fVolumeTop = fPriceTop
                fPriceDev = CSng(fVolumeTop - ((mnHeight * 2) + (1 * mfOnePixelSizeY)))
                matTradingChevron(nIndex).fPriceDev2 = fPriceDev
            Else
                CScaling.ConvertCoordinates(moPicture.UserScales(enuScaleTypes.enuScaleEvenPixels), True, 0, fCurrentPrice, fDummy, fPriceDev)
                fPrice = ClipTradingChevron(fPriceDev, fPriceTop, fVolumeBase, bClippedTop, bClippedBottom)
                fPriceDev = fPrice

                ' Records overlaps with other slots and returns this slot's repeat count, or -1
                ' while a slot other than 0 is marked clicked.
                nCreatedCtrl = CheckOverlappingPrices(nIndex, fPriceDev)

                If nCreatedCtrl > 0 Then
                    fPriceDev = ClipTradingChevron(fPriceDev, fPriceTop, fVolumeBase, bClippedTop, bClippedBottom)
                End If

                matTradingChevron(nIndex).fPriceDev2 = fPriceDev
            End If
        End If

        matTradingChevron(nIndex).sLabel = sCurrentText

        matTradingChevron(nIndex).nFillColor = nCtrlColor
        matTradingChevron(nIndex).nTextColor = nTextColor

    End Sub

    ''' <summary>
    ''' Propagates overlaps from each slot i to slot i + 1. If i + 1 already overlaps i, each
    ''' partner of i not yet paired with i + 1 is added to it; if not, i itself is added once some
    ''' partner of i is paired with i + 1. Slot 3 paired with 2 and slot 2 paired with 1 gives slot
    ''' 3 the partner 1 and a repeat count of 2.
    ''' </summary>
    Private Sub MergeOverlapList()

        Dim nParentIndex As Integer
        Dim nChildIndex As Integer
        Dim bPaired As Boolean
        Dim bClippedTop As Boolean
        Dim bClippedBottom As Boolean
        Dim nClip As Integer
        Dim fClip As Single
        Dim fPriceTop As Single
        Dim fVolumeBase As Single

        fVolumeBase = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY
        fPriceTop = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY + moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fHeight

        For nChildIndex = 1 To matTradingChevron.Length - 2
            bPaired = False
            nParentIndex = 0
            ' This branch runs when IsPaired(i + 1, i) is True.
            If matTradingChevron(nChildIndex).nRepeat > 0 And Not (IsPaired(nChildIndex + 1, nChildIndex) = False) Then
                Do While nParentIndex <= matTradingChevron(nChildIndex).anOverlapPairs.Length - 2
                    If nChildIndex + 1 > matTradingChevron(nChildIndex).anOverlapPairs(nParentIndex) Then
                        bPaired = IsPaired(nChildIndex + 1, _
                            matTradingChevron(nChildIndex).anOverlapPairs(nParentIndex))
                    Else
                        bPaired = IsPaired(matTradingChevron(nChildIndex).anOverlapPairs(nParentIndex), _
                            nChildIndex + 1)
                    End If

                    If bPaired = False Then
                        matTradingChevron(nChildIndex + 1).anOverlapPairs(matTradingChevron(nChildIndex + 1).anOverlapPairs.Length - 1) = _
                            matTradingChevron(nChildIndex).anOverlapPairs(nParentIndex)
                        ReDim Preserve matTradingChevron(nChildIndex + 1).anOverlapPairs(0 To matTradingChevron(nChildIndex + 1).anOverlapPairs.Length)
                        ' Each addition fills the spare entry, grows the array by one and counts
                        ' the repeat; a clipped slot then raises the margin at its edge to at
                        ' least 3 pixels per repeat.
                        matTradingChevron(nChildIndex + 1).nRepeat = matTradingChevron(nChildIndex + 1).nRepeat + 1
                        'clip condition
                        fClip = ClipTradingChevron(matTradingChevron(nChildIndex + 1).fPriceDev2, fPriceTop, fVolumeBase, bClippedTop, bClippedBottom)
                        If bClippedTop Then
                            nClip = 1
                        ElseIf bClippedBottom Then
                            nClip = 2
                        Else
                            nClip = 0
                        End If
                        If (nClip = 1) Then
                            'DAT-278 make mnMaxHeight relate correctly to the picture height
                            If (mnMaxHeightTop > 3 * matTradingChevron(nChildIndex + 1).nRepeat * mfOnePixelSizeY) Then
                                mnMaxHeightTop = CInt(mnMaxHeightTop)
                            Else
                                mnMaxHeightTop = CInt(3 * matTradingChevron(nChildIndex + 1).nRepeat * mfOnePixelSizeY)
                            End If
                        End If
                        If (nClip = 2) Then
                            'DAT-278 make mnMaxHeight relate correctly to the picture height
                            If (mnMaxHeightBottom > 3 * matTradingChevron(nChildIndex + 1).nRepeat * mfOnePixelSizeY) Then
                                mnMaxHeightBottom = CInt(mnMaxHeightBottom)
                            Else
                                mnMaxHeightBottom = CInt(3 * matTradingChevron(nChildIndex + 1).nRepeat * mfOnePixelSizeY)
                            End If
                        End If
                    End If

                    nParentIndex = nParentIndex + 1
                Loop
            ElseIf matTradingChevron(nChildIndex).nRepeat > 0 And (IsPaired(nChildIndex + 1, nChildIndex) = False) Then
                Do While nParentIndex <= matTradingChevron(nChildIndex).anOverlapPairs.Length - 2 And Not bPaired
                    If nChildIndex + 1 > matTradingChevron(nChildIndex).anOverlapPairs(nParentIndex) Then
                        bPaired = IsPaired(nChildIndex + 1, _
                            matTradingChevron(nChildIndex).anOverlapPairs(nParentIndex))
                    Else
                        bPaired = IsPaired(matTradingChevron(nChildIndex).anOverlapPairs(nParentIndex), _
                            nChildIndex + 1)
                    End If

                    If bPaired Then
                        matTradingChevron(nChildIndex + 1).anOverlapPairs(matTradingChevron(nChildIndex + 1).anOverlapPairs.Length - 1) = nChildIndex
                        ReDim Preserve matTradingChevron(nChildIndex + 1).anOverlapPairs(0 To matTradingChevron(nChildIndex + 1).anOverlapPairs.Length)
                        matTradingChevron(nChildIndex + 1).nRepeat = matTradingChevron(nChildIndex + 1).nRepeat + 1

                        'clip condition
                        fClip = ClipTradingChevron(matTradingChevron(nChildIndex + 1).fPriceDev2, fPriceTop, fVolumeBase, bClippedTop, bClippedBottom)
                        If bClippedTop Then
                            nClip = 1
                        ElseIf bClippedBottom Then
                            nClip = 2
                        Else
                            nClip = 0
                        End If
                        If (nClip = 1) Then
                            'DAT-278 make mnMaxHeight relate correctly to the picture height
                            If (mnMaxHeightTop > 3 * matTradingChevron(nChildIndex + 1).nRepeat * mfOnePixelSizeY) Then
                                mnMaxHeightTop = CInt(mnMaxHeightTop)
                            Else
                                mnMaxHeightTop = CInt(3 * matTradingChevron(nChildIndex + 1).nRepeat * mfOnePixelSizeY)
                            End If
                        End If
                        If (nClip = 2) Then
                            'DAT-278 make mnMaxHeight relate correctly to the picture height
                            If (mnMaxHeightBottom > 3 * matTradingChevron(nChildIndex + 1).nRepeat * mfOnePixelSizeY) Then
                                mnMaxHeightBottom = CInt(mnMaxHeightBottom)
                            Else
                                mnMaxHeightBottom = CInt(3 * matTradingChevron(nChildIndex + 1).nRepeat * mfOnePixelSizeY)
                            End If
                        End If

                    End If

                    nParentIndex = nParentIndex + 1
                Loop
            End If
        Next

    End Sub

    ''' <summary>
    ''' Draws boxes for price-less conditions at the bottom-left of the marker column, two per row,
    ''' starting 4 pixels right of the x origin and one pixel above the bottom. Each box gets its
    ''' own buffer and a two-point outline in afX/afY for the hover test. Resets the non-price
    ''' counter at the end.
    ''' </summary>
    Private Sub DrawNonPriceStops(ByRef anNonPrice() As Integer)

        Dim nPosition As Integer
        Dim nNumNonPrice As Integer
        Dim nNonPriceConditions As Integer
        Dim nLoop As Integer
        Dim nNewColor As Integer
        Dim fX As Single
        Dim fY As Single
        Dim fXBase As Single

        If moPicture Is Nothing Then Exit Sub

        fXBase = moPicture.UserScales(enuScaleTypes.enuScaleEvenPixels).tDevScale.fOriginX + (4 * mfOnePixelSizeX)

        fY = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY

        fX = fXBase
        fY = fY - (1 * mfOnePixelSizeY)

        nNumNonPrice = 0

        ' The text value is 0 when the background Or genuBlack differs from genuBlack, otherwise
        ' &HFFFF62.
        If (mnColorBackground Or enuColors.genuBlack) <> enuColors.genuBlack Then
            nNewColor = 0
        Else
            nNewColor = &HFFFF62
        End If

        ' The list holds slots from high to low index, so walking it backwards lays out the lowest
        ' slot first.
        For nLoop = anNonPrice.Length - 1 To 0 Step -1
            moPicture.Line(enuLineStyle.genuLineRaised, fX, fY - TextHeight("AB"), fX + TextWidth("AB") + (4 * mfOnePixelSizeX), fY, mnColorBackground)
            moPicture.Line(enuLineStyle.genuLineInset, fX, fY - TextHeight("AB"), fX + TextWidth("AB") + (4 * mfOnePixelSizeX), fY, nNewColor)

            ' The slot's polygon is replaced by the box corners, which WithinNonPriceStop tests.
            ReDim matTradingChevron(anNonPrice(nLoop)).afX(0 To 1)
            ReDim matTradingChevron(anNonPrice(nLoop)).afY(0 To 1)

            matTradingChevron(anNonPrice(nLoop)).afX(0) = fX
            matTradingChevron(anNonPrice(nLoop)).afX(1) = fX + TextWidth("AB") + (4 * mfOnePixelSizeX)
            matTradingChevron(anNonPrice(nLoop)).afY(0) = fY - TextHeight("AB")
            matTradingChevron(anNonPrice(nLoop)).afY(1) = fY

            ' Created once per slot and reused; ClearBuffer and EnableBuffer then direct the
            ' following text into this slot's buffer.
            If matTradingChevron(anNonPrice(nLoop)).nBuffer = 0 Then matTradingChevron(anNonPrice(nLoop)).nBuffer = moPicture.CreateBuffer(Me, enuZOrder.genuZOrderChartAndDataPanel, "TradingChevron: " & matTradingChevron(anNonPrice(nLoop)).sLabel)
            moPicture.ClearBuffer(matTradingChevron(anNonPrice(nLoop)).nBuffer)
            moPicture.EnableBuffer(matTradingChevron(anNonPrice(nLoop)).nBuffer, True, 0)
            moPicture.Text(matTradingChevron(anNonPrice(nLoop)).sLabel, fX + (8 * mfOnePixelSizeX), fY - TextHeight("AB") + (6 * mfOnePixelSizeY), TextWidth("AB"), TextHeight("AB"), nNewColor, moFont, enuTextFormat.genuTextVCenter + enuTextFormat.genuTextHCenter)

            ' After the first box of a row x moves right by the box width plus 2 pixels; after the
            ' second it returns to the base x one text height plus 2 pixels higher.
            nPosition = nPosition + 1
            If nPosition Mod 2 = 0 Then
                fX = fXBase
                fY = fY - TextHeight("AB") - (2 * mfOnePixelSizeY)
            Else
                fX = fX + TextWidth("AB") + (6 * mfOnePixelSizeX)
                fY = fY
            End If
        Next

        mnNonPriceConditions = 0

    End Sub

    ''' <summary>
    ''' Draws one chevron into its own buffer, creating the buffer on first use. A clipped price
    ''' chevron other than the drag chevron (drawn at the edge, to be dragged from there) is not
    ''' drawn. Instead, at most one up arrow and one down arrow per pass mark that
    ''' markers lie beyond the edge; the ByRef flags are shared by the caller across all chevrons.
    ''' Unclipped chevrons get the polygon, an inner outline for initial and drag chevrons,
    ''' threshold connectors, the flag, the clipped label and the line to the last step marker.
    ''' </summary>
    Private Sub DrawTradingChevron(ByVal nChevron As Integer, ByRef tStateInfo As ITradePlan.TypeTradePlanState, _
                                   ByRef bArrowUp As Boolean, ByRef bArrowDown As Boolean)

        Dim fX As Single
        Dim fY As Single
        Dim nLoop As Integer
        Dim nClip As Integer
        Dim nDiff As Integer
        Dim fTitleTop As Single
        Dim fVolumeTop As Single
        Dim fVolumeBase As Single
        Dim fPriceTop As Single
        Dim fScale As Single
        Dim nClipTop As Integer
        Dim nClipBottom As Integer
        Dim nRepeat As Integer
        Dim nPrevRepeat As Integer
        Dim afTempX(0 To CHEVRON_POINTS - 1) As Single
        Dim afTempY(0 To CHEVRON_POINTS - 1) As Single
        Dim bClippedTop As Boolean
        Dim bClippedBottom As Boolean
        Dim bHLBrush As Boolean
        Dim bHLPen As Boolean
        Dim nCtrlColor As Integer
        Dim nCtrlName As Integer
        Dim nBorderColor As Integer
        Dim nBorderColorHL As Integer
        Dim nStepColor As Integer
        Dim fXShift As Single
        Dim tRec As TypeRect
        Dim nCount As Integer

        If moPicture Is Nothing Then Exit Sub
        If Not matTradingChevron(nChevron).bAvailable Then Exit Sub

        ' The border is genuBlack unless the background test picks genuWhite.
        If (mnColorBackground Or enuColors.genuBlack) <> enuColors.genuBlack Then
            nBorderColor = enuColors.genuBlack
        Else
            nBorderColor = enuColors.genuWhite
        End If

        fXShift = 4 * mfOnePixelSizeX

        If (mnColorBackground And 255) > 128 Then
            nStepColor = &HFF70FF70
        Else
            nStepColor = &HFF0000FF
        End If

        fTitleTop = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY
        fVolumeBase = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY
        fPriceTop = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY + moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fHeight

        CScaling.ConvertCoordinates(moPicture.UserScales(enuScaleTypes.enuScaleEvenPixels), False, fX, 0, fScale, fY)

        ' Each marker has its own buffer; clearing and enabling it makes everything drawn below
        ' land in it.
        If matTradingChevron(nChevron).nBuffer = 0 Then matTradingChevron(nChevron).nBuffer = moPicture.CreateBuffer(Me, enuZOrder.genuZOrderChartAndDataPanel, "TradingChevron: " & matTradingChevron(nChevron).sLabel)
        moPicture.ClearBuffer(matTradingChevron(nChevron).nBuffer)
        moPicture.EnableBuffer(matTradingChevron(nChevron).nBuffer, True, 0)

        'The square caps have no clip so they'd get drawn all the way to the axis 
        If matTradingChevron(nChevron).nType <> enuChevronTypes.enuInitial AndAlso matTradingChevron(nChevron).nType <> enuChevronTypes.enuClose AndAlso (matTradingChevron(nChevron).nType <> enuChevronTypes.enuChevron OrElse matTradingChevron(nChevron).bFulcrum) Then
            nClip = ClipTradingChevron(matTradingChevron(nChevron).afY(0), fPriceTop, fVolumeBase, bClippedBottom, bClippedTop)

            'create arrowheads
            nClipBottom = nBorderColor
            ' Only the first clipped marker of a pass draws the arrow at that edge; later ones
            ' find bArrowUp or bArrowDown already set.
            If bClippedBottom AndAlso Not bArrowUp Then
                moPicture.Line(0, fScale, fPriceTop, fScale, fPriceTop + (15 * mfOnePixelSizeY), nClipBottom)
                moPicture.Triangle(fScale, fPriceTop, fScale + (4 * mfOnePixelSizeX), fPriceTop + (4 * mfOnePixelSizeY), fScale - (4 * mfOnePixelSizeX), fPriceTop + (4 * mfOnePixelSizeY), nClipBottom, nClipBottom)
                bArrowUp = True
            ElseIf bClippedTop AndAlso Not bArrowDown Then
                moPicture.Line(0, fScale, fVolumeBase, fScale, fVolumeBase - (15 * mfOnePixelSizeY), nClipBottom)
                moPicture.Triangle(fScale, fVolumeBase, fScale + (4 * mfOnePixelSizeX), fVolumeBase - (4 * mfOnePixelSizeY), fScale - (4 * mfOnePixelSizeX), fVolumeBase - (4 * mfOnePixelSizeY), nClipBottom, nClipBottom)
                bArrowDown = True
            End If

            ' Clipped markers stop here, leaving their buffer with at most the arrow.
            If bClippedBottom Then Exit Sub
            If bClippedTop Then Exit Sub
        End If

        ' Reached by every unclipped marker, and by initial, close and non-fulcrum drag markers
        ' wherever they lie.
        mbMarkerDrawn = True
        moPicture.Polygon(matTradingChevron(nChevron).afX, matTradingChevron(nChevron).afY, CHEVRON_POINTS, nBorderColor, matTradingChevron(nChevron).nFillColor)
        ' Initial and drag markers get an inner outline one pixel inside; these and order markers
        ' also get inset lines along the two tip edges.
        If matTradingChevron(nChevron).nType = enuChevronTypes.enuChevron Or matTradingChevron(nChevron).nType = enuChevronTypes.enuInitial Then
            Call CreateShadow(nChevron, afTempX, afTempY)
            moPicture.Polygon(afTempX, afTempY, CHEVRON_POINTS, nBorderColor, matTradingChevron(nChevron).nFillColor)
        End If

        If matTradingChevron(nChevron).nType = enuChevronTypes.enuChevron Or _
        matTradingChevron(nChevron).nType = enuChevronTypes.enuInitial Or _
        matTradingChevron(nChevron).nType = enuChevronTypes.enuOrder Then
            Call CreateShadow(nChevron, afTempX, afTempY)
            moPicture.Line(enuLineStyle.genuLineInset, afTempX(0) + (1 * mfOnePixelSizeX), afTempY(0), afTempX(1) + (1 * mfOnePixelSizeY), afTempY(1), nBorderColor)
            moPicture.Line(enuLineStyle.genuLineInset, afTempX(0) + (1 * mfOnePixelSizeX), afTempY(0), afTempX(4) + (1 * mfOnePixelSizeY), afTempY(4), nBorderColor)
        End If

        ' Counts later price-based slots that list this one as a partner; when any exist, the flag
        ' and the step connector are left out for this marker.
        For nPrevRepeat = nChevron + 1 To matTradingChevron.Length - 1
            If IsPaired(nPrevRepeat, nChevron) And matTradingChevron(nPrevRepeat).bPriceBased Then
                nRepeat = nRepeat + 1
            Else
                nRepeat = nRepeat
            End If
        Next


        'get text and offset
        If matTradingChevron(nChevron).bFulcrum Then
            ' Fulcrum labels start at the tip; other labels start at the shoulders.
            tRec.nLeft = CInt(matTradingChevron(nChevron).afX(0))
        Else
            tRec.nLeft = CInt(matTradingChevron(nChevron).afX(1))
        End If

        tRec.nRight = CInt(matTradingChevron(nChevron).afX(2))
        tRec.nTop = CInt(matTradingChevron(nChevron).afY(4) + (1 * mfOnePixelSizeY))
        tRec.nBottom = CInt(matTradingChevron(nChevron).afY(2) - (1 * mfOnePixelSizeY))

        ' A threshold marker is joined to its parent by three step-colored lines: from its right
        ' edge to x nClipTop, across to a pixel short of the parent's tip y, and from nClipBottom
        ' to nClipTop at the parent's tip y. The x positions step past the "V" flag width when the
        ' parent is not a drag marker, and depend on which of the two carries more overlaps.
        If matTradingChevron(nChevron).bThreshold Then
            If (matTradingChevron(nChevron).nRepeat = 0 And matTradingChevron(matTradingChevron(nChevron).nParent).nRepeat = 0) Or _
                matTradingChevron(matTradingChevron(nChevron).nParent).nRepeat > matTradingChevron(nChevron).nRepeat Then

                If matTradingChevron(matTradingChevron(nChevron).nParent).nType <> enuChevronTypes.enuChevron Then
                    nClipTop = CInt(matTradingChevron(matTradingChevron(nChevron).nParent).afX(2) + TextWidth("V") + (3 * mfOnePixelSizeX) + (4 * mfOnePixelSizeX))
                Else
                    nClipTop = CInt(matTradingChevron(matTradingChevron(nChevron).nParent).afX(2) + (4 * mfOnePixelSizeX))
                End If

            ElseIf matTradingChevron(nChevron).nRepeat > matTradingChevron(matTradingChevron(nChevron).nParent).nRepeat Then
                If matTradingChevron(matTradingChevron(nChevron).nParent).nType <> enuChevronTypes.enuChevron Then
                    nClipTop = CInt(matTradingChevron(nChevron).afX(2) + TextWidth("V") + (3 * mfOnePixelSizeX) + (4 * mfOnePixelSizeX))
                Else
                    nClipTop = CInt(matTradingChevron(nChevron).afX(2) + (4 * mfOnePixelSizeX))
                End If
            Else
                nClipTop = CInt(tRec.nRight + (4 * mfOnePixelSizeX))
            End If


            If matTradingChevron(matTradingChevron(nChevron).nParent).nRepeat = 0 Then
                If matTradingChevron(matTradingChevron(nChevron).nParent).nType <> enuChevronTypes.enuChevron Then
                    nClipBottom = CInt(matTradingChevron(matTradingChevron(nChevron).nParent).afX(2) + TextWidth("V") + (4 * mfOnePixelSizeX))
                Else
                    nClipBottom = CInt(matTradingChevron(matTradingChevron(nChevron).nParent).afX(2) + (1 * mfOnePixelSizeX))
                End If
            Else
                nClipBottom = CInt(matTradingChevron(matTradingChevron(nChevron).nParent).afX(2) + (1 * mfOnePixelSizeX))
            End If


            If matTradingChevron(nChevron).afY(0) > matTradingChevron(matTradingChevron(nChevron).nParent).afY(0) Then
                nDiff = CInt(matTradingChevron(matTradingChevron(nChevron).nParent).afY(0) - (1 * mfOnePixelSizeY))
            ElseIf matTradingChevron(nChevron).afY(0) < matTradingChevron(matTradingChevron(nChevron).nParent).afY(0) Then
                nDiff = CInt(matTradingChevron(matTradingChevron(nChevron).nParent).afY(0) + (1 * mfOnePixelSizeY))
            Else
                nDiff = CInt(matTradingChevron(matTradingChevron(nChevron).nParent).afY(0))
            End If

            moPicture.Line(enuLineStyle.genuLineSolid, tRec.nRight, matTradingChevron(nChevron).afY(0), nClipTop, matTradingChevron(nChevron).afY(0), nStepColor)
            moPicture.Line(enuLineStyle.genuLineSolid, nClipTop, matTradingChevron(nChevron).afY(0), nClipTop, nDiff, nStepColor)
            moPicture.Line(enuLineStyle.genuLineSolid, nClipBottom, matTradingChevron(matTradingChevron(nChevron).nParent).afY(0), nClipTop, matTradingChevron(matTradingChevron(nChevron).nParent).afY(0), nStepColor)
        End If

        If nRepeat = 0 And Not matTradingChevron(nChevron).bThreshold Then
            Call DrawFlag(nChevron, tRec)
        End If

        ' nClipBottom is reused as the label's x offset: 5 pixels for a one-character label, 2 for
        ' two, none for longer ones.
        If Len(matTradingChevron(nChevron).sLabel) = 1 Then
            nClipBottom = CInt(5 * mfOnePixelSizeX)
        ElseIf Len(matTradingChevron(nChevron).sLabel) = 2 Then
            nClipBottom = CInt(2 * mfOnePixelSizeX)
        Else
            nClipBottom = 0
        End If
        moPicture.ClipText(matTradingChevron(nChevron).afX(1) + nClipBottom, _
                           matTradingChevron(nChevron).afY(4) + (1 * mfOnePixelSizeY), _
                           enuTextFormat.genuTextHCenter, _
                           tRec.nLeft, tRec.nRight, tRec.nTop, tRec.nBottom, _
                           matTradingChevron(nChevron).sLabel, _
                           matTradingChevron(nChevron).nTextColor, moFont)

        ' Connects the marker's tip to the x of a step line at fPriceDev2, for unstacked markers
        ' other than position, initial and close: a drag marker uses the step flagged last, others
        ' the last step record, each only when that record is marked drawn.
        If tStateInfo.nNumSteps > 0 AndAlso matTradingChevron(nChevron).nType <> enuChevronTypes.enuPosition AndAlso matTradingChevron(nChevron).nType <> enuChevronTypes.enuInitial AndAlso matTradingChevron(nChevron).nType <> enuChevronTypes.enuClose AndAlso nRepeat = 0 Then
            If matTradingChevron(nChevron).nType = enuChevronTypes.enuChevron Then
                For nCount = 0 To matStepRecord.Length - 1
                    If matStepRecord(nCount).bLastOrder AndAlso matStepRecord(nCount).bDrawn Then
                        moPicture.Line(enuLineStyle.genuLineSolid, matStepRecord(nCount).fXPos, matTradingChevron(nChevron).fPriceDev2, matTradingChevron(nChevron).afX(0), matTradingChevron(nChevron).fPriceDev2, nBorderColor)
                        Exit For
                    End If
                Next
            Else
                If matStepRecord(tStateInfo.nNumSteps - 1).bDrawn Then moPicture.Line(enuLineStyle.genuLineSolid, matStepRecord(tStateInfo.nNumSteps - 1).fXPos, matTradingChevron(nChevron).fPriceDev2, matTradingChevron(nChevron).afX(0), matTradingChevron(nChevron).fPriceDev2, nBorderColor)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Draws the price as a tip above the marker into its buffer with the template's chevron font;
    ''' text longer than five characters, such as "1234.5", starts 4 pixels further left.
    ''' </summary>
    Private Sub DrawPrice(ByVal nType As Integer)

        Dim fHeight As Single
        Dim fWidth As Single
        Dim nBrdrColor As Integer
        Dim nClipPrice As Integer
        Dim sPriceTip As String

        If moPicture Is Nothing Then Exit Sub
        If matTradingChevron(nType).bAvailable = False Then Exit Sub

        nBrdrColor = &HFF000000

        sPriceTip = CStr(matTradingChevron(nType).fCurrentPrice)
        If Len(sPriceTip) > 5 Then
            nClipPrice = CInt(4 * mfOnePixelSizeX)
        Else
            nClipPrice = 0
        End If

        fWidth = moPicture.TextWidthEx(sPriceTip, moTemplate.ChevronFont)
        fHeight = moPicture.TextHeightEx(sPriceTip, moTemplate.ChevronFont)


        moPicture.EnableBuffer(matTradingChevron(nType).nBuffer, True, 0)

        ' The tip background value is &HFFD0D0D0 when the low 24 bits of the background are all
        ' set, otherwise -1.
        moPicture.Line(enuLineStyle.genuLineRaised, matTradingChevron(nType).afX(1) - nClipPrice, matTradingChevron(nType).afY(3) - (fHeight * mfOnePixelSizeY), matTradingChevron(nType).afX(1) - nClipPrice + fWidth, matTradingChevron(nType).afY(3), IIf((mnColorBackground And &HFFFFFF) = &HFFFFFF, &HFFD0D0D0, -1))
        moPicture.Text(sPriceTip, matTradingChevron(nType).afX(1) - nClipPrice, matTradingChevron(nType).afY(3) - (fHeight * mfOnePixelSizeY), fWidth, fHeight, nBrdrColor, moTemplate.ChevronFont, enuTextFormat.genuTextBottom + enuTextFormat.genuTextHCenter)

    End Sub

    ''' <summary>
    ''' Fills afX/afY with the marker's polygon moved one pixel inward on every side; used for the
    ''' inner outline and the tip-edge lines.
    ''' </summary>
    Private Sub CreateShadow(ByVal nType As Integer, ByRef afX() As Single, ByRef afY() As Single)

        afX(0) = matTradingChevron(nType).afX(0) + (1 * mfOnePixelSizeX)
        afX(1) = matTradingChevron(nType).afX(1)
        afX(2) = matTradingChevron(nType).afX(2) - (1 * mfOnePixelSizeX)
        afX(3) = matTradingChevron(nType).afX(3) - (1 * mfOnePixelSizeX)
        afX(4) = matTradingChevron(nType).afX(4)

        afY(0) = matTradingChevron(nType).afY(0)
        afY(1) = matTradingChevron(nType).afY(1) - (1 * mfOnePixelSizeY)
        afY(2) = matTradingChevron(nType).afY(2) - (1 * mfOnePixelSizeY)
        afY(3) = matTradingChevron(nType).afY(3) + (1 * mfOnePixelSizeY)
        afY(4) = matTradingChevron(nType).afY(4) + (1 * mfOnePixelSizeY)

    End Sub

    ''' <summary>
    ''' Draws the small tab right of the label area: virtuals show "O" when tied to an order, else
    ''' "V"; entry orders and entry positions show their FlagPCText; other orders show "O". Other
    ''' markers, hidden flags and label areas under 2 pixels tall get no tab.
    ''' </summary>
    Private Sub DrawFlag(ByVal nIndex As Integer, ByRef tRec As TypeRect)

        Dim nNeutral As Integer
        Dim nWhite As Integer
        Dim sText As String

        If moPicture Is Nothing Then Exit Sub
        If matTradingChevron(nIndex).bHideFlag Then Exit Sub

        Select Case matTradingChevron(nIndex).nType
            Case enuChevronTypes.enuVirtual
                If matTradingChevron(nIndex).bHasOrderTie Then
                    sText = "O"
                Else
                    sText = "V"
                End If
            Case enuChevronTypes.enuOrder
                If matTradingChevron(nIndex).bEntry Then
                    sText = FlagPCText(matTradingChevron(nIndex).nPeriodicity, matTradingChevron(nIndex).nCompression)
                Else
                    sText = "O"
                End If
            Case enuChevronTypes.enuPosition
                If matTradingChevron(nIndex).bEntry Then
                    sText = FlagPCText(matTradingChevron(nIndex).nPeriodicity, matTradingChevron(nIndex).nCompression)
                Else
                    Exit Sub
                End If

            Case Else
                Exit Sub
        End Select

        If mnColorBackground > 0 Then
            nNeutral = &HFF000000
        Else
            nNeutral = &HFFCCCCCC
        End If

        nWhite = -1

        If (tRec.nBottom - tRec.nTop) < (2 * mfOnePixelSizeY) Then Exit Sub
        moPicture.Line(enuLineStyle.genuLineRaised, tRec.nRight, tRec.nTop - (1 * mfOnePixelSizeY), tRec.nRight + TextWidth(sText) + (3 * mfOnePixelSizeX), tRec.nBottom + (1 * mfOnePixelSizeY), nWhite)
        moPicture.Line(enuLineStyle.genuLineInset, tRec.nRight, tRec.nTop - (1 * mfOnePixelSizeY), tRec.nRight + TextWidth(sText) + (3 * mfOnePixelSizeX), tRec.nBottom + (1 * mfOnePixelSizeY), nNeutral)
        moPicture.ClipText(matTradingChevron(nIndex).afX(3) + (2 * mfOnePixelSizeX), matTradingChevron(nIndex).afY(3) + (1 * mfOnePixelSizeY), _
                           enuTextFormat.genuTextHCenter, _
                           tRec.nLeft + TextWidth(sText), tRec.nRight + TextWidth(sText) + (3 * mfOnePixelSizeX), tRec.nTop, tRec.nBottom, _
                           sText, _
                           &HFF000000, moFont)

    End Sub

    ''' <summary>
    ''' Short periodicity text for flags. Compressed kinds pass the compression to TL, so daily with
    ''' compression 1 gives TL("D") and with 5 gives TL("%1D", 5); tick, minute, weekly, monthly,
    ''' quarterly and yearly follow the same rule, the other listed kinds have one text each, and
    ''' anything else gives TL("U").
    ''' </summary>
    Private Function FlagPCText(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As String

        Select Case nPeriodicity
            Case enuPeriodicity.genu3LineBreak
                Return TL("3LB")
            Case enuPeriodicity.genuVariablePeriodicity
                Return TL("V")
            Case enuPeriodicity.genuVariableDayPeriodicity
                Return TL("R")
            Case enuPeriodicity.genuRangeKagi
                Return TL("RK")
            Case enuPeriodicity.genuHeikinAshi
                Return TL("HA")
            Case enuPeriodicity.genuPointAndFigure
                Return TL("PF")
            Case enuPeriodicity.genuTick
                Return TIIf(nCompression <= 1, TL("T"), TL("%1T", nCompression))
            Case enuPeriodicity.genu1Minute
                Return TIIf(nCompression <= 1, TL("1 M"), TL("%1M", nCompression))
            Case enuPeriodicity.genuDaily
                Return TIIf(nCompression <= 1, TL("D"), TL("%1D", nCompression))
            Case enuPeriodicity.genuWeekly
                Return TIIf(nCompression <= 1, TL("W"), TL("%1W", nCompression))
            Case enuPeriodicity.genuMonthly
                Return TIIf(nCompression <= 1, TL("MN"), TL("%1MN", nCompression))
            Case enuPeriodicity.genuQuarterly
                Return TIIf(nCompression <= 1, TL("Q"), TL("%1Q", nCompression))
            Case enuPeriodicity.genuYearly
                Return TIIf(nCompression <= 1, TL("Y"), TL("%1Y", nCompression))
            Case enuPeriodicity.genuAutomatic
                Return TL("A")
            Case Else
                Return TL("U")
        End Select

    End Function

    ''' <summary>
    ''' True when nType1 is available, has the higher index and lists nType2 among its partners; the
    ''' spare last entry is not searched. Pairs are stored only on the higher slot, so argument
    ''' order matters.
    ''' </summary>
    Private Function IsPaired(ByVal nType1 As Integer, ByVal nType2 As Integer) As Boolean

        Dim nCounter As Integer = 0
        Dim bFound As Boolean = False

        'check the overlap for the pair between chevrons
        If matTradingChevron(nType1).bAvailable And nType1 > nType2 Then
            Do While nCounter < matTradingChevron(nType1).anOverlapPairs.Length - 1 And Not bFound
                If matTradingChevron(nType1).anOverlapPairs(nCounter) = nType2 Then
                    bFound = True
                End If
                nCounter = nCounter + 1
            Loop
        End If

        IsPaired = bFound

    End Function

    ''' <summary>
    ''' True returns the smallest index among the slot and its partners, False the largest; slot 5
    ''' with partners 2 and 4 gives 2 or 5.
    ''' </summary>
    Private Function HighestOrLowestOverlap(ByVal nType As Integer, ByVal bIsHigh As Boolean) As Integer

        Dim nLoop As Integer = 0
        Dim nNeutral As Integer

        nNeutral = nType

        Do While nLoop < matTradingChevron(nType).anOverlapPairs.Length - 1
            If bIsHigh Then
                If matTradingChevron(nType).anOverlapPairs(nLoop) < nNeutral Then
                    nNeutral = matTradingChevron(nType).anOverlapPairs(nLoop)
                End If
            Else
                If matTradingChevron(nType).anOverlapPairs(nLoop) > nNeutral Then
                    nNeutral = matTradingChevron(nType).anOverlapPairs(nLoop)
                End If
            End If

            nLoop = nLoop + 1
        Loop

        HighestOrLowestOverlap = nNeutral

    End Function

    ''' <summary>
    ''' Scans other available, unclipped, price-based slots that are not initial or close and are
    ''' either lower than this one or higher and not yet paired with it. On a vertical overlap with
    ''' an unmarked partner, the pair is stored on the higher slot, which also inherits the lower
    ''' slot's partners and takes its y. Returns this slot's repeat count.
    ''' </summary>
    Private Function CheckOverlappingPrices(ByVal nCurrentIndex As Integer, ByRef fPrice As Single) As Integer

        Dim fNeutral As Single = 0
        Dim nChildIndex As Integer
        Dim nParentIndex As Integer
        Dim nCounter As Integer = 0
        Dim nNewX As Integer
        Dim nParent As Integer
        Dim nChild As Integer
        Dim bClippedTop As Boolean
        Dim bClippedBottom As Boolean
        Dim nClip As Integer
        Dim fClip As Single
        Dim fVolumeBase As Single
        Dim fVolumeTop As Single
        Dim fPriceTop As Single
        Dim fX As Single

        'first, did not consider overlapping on a shown order since it may scramble the chevron view.
        If GetClicked() > 0 Then
            ' GetClicked returns -1 when nothing is marked and 0 when only slot 0 is, so neither
            ' case stops stacking.
            Return -1
        End If

        fX = moPicture.UserScales(enuScaleTypes.enuScaleEvenPixels).tDevScale.fOriginX + (3 * mfOnePixelSizeX)
        fVolumeBase = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY
        fPriceTop = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY + moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fHeight


        ' Slot 0 is not scanned, so the initial marker never takes part.
        For nParentIndex = 1 To matTradingChevron.Length - 1
            'If the price overlaps with a price walk it up
            'make sure it doesnt start clipped again

            fClip = ClipTradingChevron(fPrice, fPriceTop, fVolumeBase, bClippedTop, bClippedBottom)
            If bClippedTop Then
                nClip = 1
            ElseIf bClippedBottom Then
                nClip = 2
            Else
                nClip = 0
            End If

            If matTradingChevron(nParentIndex).bAvailable And _
           Not matTradingChevron(nParentIndex).bClipped _
          And matTradingChevron(nParentIndex).bPriceBased _
          And (nParentIndex < nCurrentIndex Or nCurrentIndex < nParentIndex And Not IsPaired(nParentIndex, nCurrentIndex)) _
          And matTradingChevron(nParentIndex).nType <> enuChevronTypes.enuInitial AndAlso matTradingChevron(nParentIndex).nType <> enuChevronTypes.enuClose Then

                If CheckPriceInRange(nCurrentIndex, nParentIndex, fNeutral, bClippedBottom) Then
                    If Not matTradingChevron(nParentIndex).bClicked Then
                        nCounter = nCounter + 1

                        ' Placing slot 6 over slot 3 records 3 in slot 6's list; placing slot 2
                        ' over an unpaired slot 5 records 2 in slot 5's list.
                        If nCurrentIndex > nParentIndex Then
                            nChild = nCurrentIndex
                            nParent = nParentIndex
                        Else
                            nChild = nParentIndex
                            nParent = nCurrentIndex
                        End If

                        matTradingChevron(nChild).anOverlapPairs(matTradingChevron(nChild).anOverlapPairs.Length - 1) = nParent
                        ReDim Preserve matTradingChevron(nChild).anOverlapPairs(0 To matTradingChevron(nChild).anOverlapPairs.Length)
                        matTradingChevron(nChild).nRepeat = matTradingChevron(nChild).nRepeat + 1

                        For nChildIndex = 0 To matTradingChevron(nParent).anOverlapPairs.Length - 2
                            If Not ContainsOverlap(nChild, matTradingChevron(nParent).anOverlapPairs(nChildIndex)) Then
                                matTradingChevron(nChild).anOverlapPairs(matTradingChevron(nChild).anOverlapPairs.Length - 1) = matTradingChevron(nParent).anOverlapPairs(nChildIndex)
                                ReDim Preserve matTradingChevron(nChild).anOverlapPairs(0 To matTradingChevron(nChild).anOverlapPairs.Length)
                                nCounter = nCounter + 1
                                matTradingChevron(nChild).nRepeat = matTradingChevron(nChild).nRepeat + 1
                            End If
                        Next

                        ' The higher slot takes the lower slot's y, which the first loop of
                        ' DrawChevronsIntoBuffers later applies to the whole stack.
                        matTradingChevron(nChild).fPriceDev2 = fNeutral
                    End If

                    ' nCounter counts the partners added in this call, so the margin here follows
                    ' them rather than nRepeat.
                    If (nClip = 1) Then
                        'DAT-278 make mnMaxHeight relate correctly to the picture height
                        If (mnMaxHeightTop > 3 * nCounter * mfOnePixelSizeY) Then
                            mnMaxHeightTop = CInt(mnMaxHeightTop)
                        Else
                            mnMaxHeightTop = CInt(3 * nCounter * mfOnePixelSizeY)
                        End If
                    End If
                    If (nClip = 2) Then
                        'DAT-278 make mnMaxHeight relate correctly to the picture height
                        If (mnMaxHeightBottom > 3 * nCounter * mfOnePixelSizeY) Then
                            mnMaxHeightBottom = CInt(mnMaxHeightBottom)
                        Else
                            mnMaxHeightBottom = CInt(3 * nCounter * mfOnePixelSizeY)
                        End If
                    End If
                End If
            End If
        Next

        Return matTradingChevron(nCurrentIndex).nRepeat

    End Function

    ''' <summary>
    ''' Like IsPaired but without index order or availability checks: whether nTypeToSearch is among
    ''' nIndex's partners, spare entry excluded.
    ''' </summary>
    Private Function ContainsOverlap(ByVal nIndex As Integer, ByVal nTypeToSearch As Integer) As Boolean
        Dim nT As Integer
        Dim bIsPaired As Boolean

        For nT = 0 To matTradingChevron(nIndex).anOverlapPairs.Length - 2
            If matTradingChevron(nIndex).anOverlapPairs(nT) = nTypeToSearch Then
                bIsPaired = True
                Exit For
            End If
        Next

        ContainsOverlap = bIsPaired
    End Function

    ''' <summary>
    ''' Decides whether two slots' bodies overlap vertically, taking the higher index as child. A
    ''' tolerance fPointer of 3 pixels per repeat difference between the child's highest-index
    ''' partner and the child widens the test; when the parent's midpoint plus a margin is clipped,
    ''' that margin replaces it. On overlap fUpdatedPrice receives the parent's fPriceDev2.
    ''' </summary>
    Private Function CheckPriceInRange(ByVal nIndex As Integer, ByVal nIndexToCompare As Integer, ByRef fUpdatedPrice As Single, ByRef bOverlap As Boolean) As Boolean

        Dim fPointer As Single
        Dim fNeutral As Single
        Dim fPrice As Single
        Dim fPriceDev As Single
        Dim nClip As Integer
        Dim nSum As Integer
        Dim fSum1 As Single
        Dim fSum2 As Single
        Dim nChild As Integer
        Dim nParent As Integer
        Dim fNonPriceLines As Single
        Dim fVolumeBase As Single
        Dim fPriceTop As Single
        Dim bClippedTop As Boolean
        Dim bClippedBottom As Boolean

        If nIndex > nIndexToCompare Then
            nParent = nIndexToCompare
            nChild = nIndex
        Else
            nParent = nIndex
            nChild = nIndexToCompare
        End If

        ' Body midpoints: a child with afY from 194 to 206 has a midpoint of 200.
        fSum1 = (matTradingChevron(nChild).afY(2) + matTradingChevron(nChild).afY(4)) / 2
        fSum2 = (matTradingChevron(nParent).afY(2) + matTradingChevron(nParent).afY(4)) / 2

        nSum = CInt(matTradingChevron(nChild).nRepeat * 3 * mfOnePixelSizeY)

        fPointer = CSng((matTradingChevron(HighestOrLowestOverlap(nChild, False)).nRepeat * 3 * mfOnePixelSizeY) - _
                        (matTradingChevron(nChild).nRepeat * 3 * mfOnePixelSizeY))

        fVolumeBase = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY - _
                      ((CInt(mnNonPriceConditions / 4) + 1) * ((2 * mfOnePixelSizeY) + TextHeight("AB")))
        fPriceTop = moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fOriginY + moPicture.UserScales(enuScaleTypes.enuScaleDevice).tDevScale.fHeight

        fPrice = matTradingChevron(nParent).fPriceDev2


        CScaling.ConvertCoordinates(moPicture.UserScales(enuScaleTypes.enuScaleEvenPixels), True, 0, fPrice, fNeutral, fPriceDev)
        fPriceDev = ClipTradingChevron(fPriceDev, fPriceTop, fVolumeBase, bClippedTop, bClippedBottom)

        fNonPriceLines = ClipTradingChevron(fSum2 + mnMaxHeightBottom, fPriceTop, fVolumeBase, bClippedTop, bClippedBottom)

        If bClippedBottom Then
            If nSum >= mnMaxHeightBottom Then
                fPointer = 0
            Else
                fPointer = mnMaxHeightBottom
            End If
        End If

        fNonPriceLines = ClipTradingChevron(fSum2 - mnMaxHeightTop, fPriceTop, fVolumeBase, bClippedTop, bClippedBottom)
        If bClippedTop Then
            If nSum >= mnMaxHeightTop Then
                fPointer = 0
            Else
                fPointer = mnMaxHeightTop
            End If
        End If


        ' Overlap when an edge of one body lies between the other's midpoint and its edge widened
        ' by fPointer. With a child at 194..206 (midpoint 200), a parent at 196..208 and no
        ' tolerance, the parent's afY(4) of 196 is under 200 and not under 194, so they overlap.
        If (matTradingChevron(nParent).afY(2) > fSum1 And _
            matTradingChevron(nParent).afY(2) <= Math.Round(matTradingChevron(nChild).afY(2) + fPointer)) _
        Or (matTradingChevron(nParent).afY(4) < fSum1 And _
             matTradingChevron(nParent).afY(4) >= Math.Round(matTradingChevron(nChild).afY(4) - fPointer)) _
        Or (matTradingChevron(nChild).afY(2) + fPointer > fSum2 + 2 And _
            matTradingChevron(nChild).afY(2) + fPointer <= matTradingChevron(nParent).afY(2)) _
        Or (matTradingChevron(nChild).afY(4) - fPointer < fSum2 - 2 And _
            matTradingChevron(nChild).afY(4) - fPointer >= matTradingChevron(nParent).afY(4)) Then
            fUpdatedPrice = CSng(fPrice)

            CheckPriceInRange = True
        End If

    End Function

    ''' <summary>
    ''' Limits a device y to the marker area and reports which edge was hit. The bottom limit is
    ''' fVolumeY less the rows of price-less boxes, half a text height plus one pixel, and
    ''' mnMaxHeightBottom; the top limit is fTitleY plus the same half height and mnMaxHeightTop.
    ''' The bottom test runs first.
    ''' </summary>
    Private Function ClipTradingChevron(ByVal fPriceDev As Single, ByVal fTitleY As Single, ByVal fVolumeY As Single, ByRef bClippedTop As Boolean, ByRef bClippedBottom As Boolean) As Single

        Dim fClipResult As Single
        Dim fNonPriceHeight As Single
        Dim fNewVolumeY As Single

        If mnNonPriceConditions > 0 Then
            ' Five boxes give 5 \ 4 + 1 = 2 rows; with text 12 high and a pixel size of 1 that is
            ' 2 × 14 = 28.
            fNonPriceHeight = ((mnNonPriceConditions \ 4) + 1) * ((2 * mfOnePixelSizeY) + TextHeight("AB"))
        Else
            fNonPriceHeight = 0
        End If

        fNewVolumeY = fVolumeY - fNonPriceHeight

        ' fVolumeY 400 with 28 for the boxes, mnHeight 12 and no margin gives a limit of 400 - 28
        ' - 7 = 365, so a y of 380 returns 365 with bClippedBottom set.
        If fPriceDev >= fNewVolumeY - (((mnHeight / 2) + 1) * mfOnePixelSizeY) - mnMaxHeightBottom Then
            fClipResult = fNewVolumeY - (((mnHeight / 2) + 1) * mfOnePixelSizeY) - mnMaxHeightBottom
            bClippedBottom = True
            bClippedTop = False
        ElseIf fPriceDev <= fTitleY + (((mnHeight / 2) + 1) * mfOnePixelSizeY) + mnMaxHeightTop Then
            fClipResult = fTitleY + (((mnHeight / 2) + 1) * mfOnePixelSizeY) + mnMaxHeightTop
            bClippedTop = True
            bClippedBottom = False
        Else
            fClipResult = fPriceDev
            bClippedBottom = False
            bClippedTop = False
        End If

        ClipTradingChevron = fClipResult

    End Function

    ''' <summary>
    ''' Measures with moFont, the reduced font set by Draw or ChevronAreaWidth, which must run
    ''' first.
    ''' </summary>
    Private Function TextHeight(ByVal sText As String) As Single

        TextHeight = moPicture.TextHeightEx(sText, moFont)

    End Function


    Private Function TextWidth(ByVal sText As String) As Single

        TextWidth = moPicture.TextWidthEx(sText, moFont)

    End Function

    ''' <summary>
    ''' Builds the menu from the plan state queried at level 0 and returns True whenever the picture
    ''' is set; the item ids are what moChevronMenu_Click compares.
    ''' </summary>
    Private Function InitializeChevronMenu(ByVal bInitial As Boolean, _
                                           ByVal bVirtual As Boolean, _
                                           ByVal bCancelOrder As Boolean, _
                          ByRef oChevronMenu As CContextMenu) As Boolean

        Dim oMenuItem As CMenuItem

        If moPicture Is Nothing Then Exit Function
        oChevronMenu.Dispose()
        oMenuItem = New CMenuItem
        oMenuItem.Initialize(TL("Chevron Menu"), "mnuChartMenu", False)
        Dim oState As ITradePlan.TypeTradePlanState = moTradePlanManager.TradePlanState(CType(moDP, CNSDPBase), 0)

        ' Initial marker with no position, activity or edit mode: only the virtual-stop
        ' configuration item.
        If bInitial AndAlso Not oState.bInPosition AndAlso Not oState.bActive AndAlso Not oState.bEditMode Then
            oMenuItem.AddItem(TL("Configure Virtual Stops"), "mnuConfigureVirtuals", False)
        Else
            If oState.bCompleted Then
                oMenuItem.AddItem(TL("Remove Trade Plan"), "mnuUnapplyTradePlan", False)
            Else
                ' Outside edit mode and with matching periodicity and compression: Orders plus
                ' Apply when the plan has no steps, or plus Remove when it has.
                If (Not oState.bEditMode) AndAlso DirectCast(moDP, CNSDPBase).Periodicity = oState.nPeriodicity AndAlso DirectCast(moDP, CNSDPBase).Compression = oState.nCompression Then
                    If oState.nNumSteps = 0 Then
                        oMenuItem.AddItem(TL("Orders"), "mnuEditTradePlan", False)
                        oMenuItem.AddItem(TL("Apply Trade Plan"), "mnuApplyTradePlan", False)
                    Else
                        oMenuItem.AddItem(TL("Orders"), "mnuEditTradePlan", False)
                        oMenuItem.AddItem(TL("Remove Trade Plan"), "mnuUnapplyTradePlan", False)
                    End If
                End If
                ' A separator "-" is added only after existing items. Both Close Position and the
                ' active-plan Cancel Order carry the id mnuClosePosition, so both run
                ' ClosePosition.
                If oState.bInPosition Then
                    If oMenuItem.Count > 0 Then oMenuItem.AddItem("-", "mnuApplyTradePlanBreak", False)
                    oMenuItem.AddItem(TL("Close Position"), "mnuClosePosition", False)
                ElseIf oState.bActive Then
                    If oMenuItem.Count > 0 Then oMenuItem.AddItem("-", "mnuApplyTradePlanBreak", False)
                    oMenuItem.AddItem(TL("Cancel Order"), "mnuClosePosition", False)
                End If
                ' Virtual markers add Remove Condition; order markers add Cancel Order when in
                ' position.
                If bVirtual Then
                    Call oMenuItem.AddItem(TL("Remove Condition"), "mnuRemoveStop", False)
                ElseIf bCancelOrder AndAlso oState.bInPosition Then
                    oMenuItem.AddItem(TL("Cancel Order"), "mnuCancelOrder", False)

                End If
            End If
        End If
        oChevronMenu.Initialize(oMenuItem)
        Return True

    End Function

#End Region

#Region " Stops on chart "
    ''' <summary>
    ''' Plots the plan's stop conditions into one buffer through moPlot, marks the completion bar,
    ''' then draws the child graphs with the same rectangle. Stops are plotted only when the plan
    ''' for sAccount matches the chart's periodicity and compression.
    ''' </summary>
    Private Sub DrawStopsIntoBuffers(ByVal fOri_X As Single, _
                                 ByVal fOri_Y As Single, _
                                 ByVal fWidth As Single, _
                                 ByVal fHeight As Single, _
                                 ByVal nStartRec As Integer, _
                                 ByVal nEndRec As Integer, _
                                 ByVal sAccount As String)

        Dim colPositionInfo As List(Of CPositionInfo)
        Dim enuSignal As enuSignals
        Dim nRec As Integer
        Dim nRec1 As Integer
        Dim nRec2 As Integer
        Dim nRec3 As Integer
        Dim fEntry As Single
        Dim nStep As Integer
        Dim oCondition As ITradeCondition
        Dim nLegIndex As Integer
        Dim oDisplaySettings As INSDisplaySettings
        Dim oG As CGraphBase
        Dim oStoredSignals As CSignals
        Dim oTP As ITradePlan
        Dim oStep As ITradeStep
        Dim nRecColor As Integer
        Dim nCount As Integer
        Dim nEndDateRec As Integer

        If moDP Is Nothing Then Exit Sub
        If DirectCast(moDP, CNSDPBase).NumRec <= 0 Then Exit Sub
        If mnStopsBuffer = 0 Then mnStopsBuffer = moPicture.CreateBuffer(Me, enuZOrder.genuZOrderChartAndDataPanel, "TradePlanStops")
        moPicture.ClearBuffer(mnStopsBuffer)
        moPicture.EnableBuffer(mnStopsBuffer, True, 0)
        ' The plot is created once through the outer graph manager with this object as child, then
        ' reinitialized for the chart's periodicity and compression; later calls reuse it after
        ' Terminate(True).
        If moPlot Is Nothing Then
            moPlot = moGraphManager.CreateSystemPlot(moDP, DirectCast(moDP, CNSDPBase).Periodicity, DirectCast(moDP, CNSDPBase).Compression, "", "CTradePlanPlotManager", enuPlotType.genuPlotTypeLine, "CTradePlanPlotManager", Me)
            moPlot.Terminate(False)
            moPlot.ProgID = "CTradePlanPlotManager"
            moPlot.Initialize(Me, moDP, DirectCast(moDP, CNSDPBase).Periodicity, DirectCast(moDP, CNSDPBase).Compression, "", enuPlotType.genuPlotTypeLine, CType(-1, enuPCDChartZone))
            moPlot.Name = "CTradePlanPlotManager"
        Else
            moPlot.Terminate(True)
        End If

        oTP = moTradePlanManager.TradePlan(sAccount, DirectCast(moDP, CNSDPBase).Symbol, DirectCast(moDP, CNSDPBase).Country, DirectCast(moDP, CNSDPBase).Exchange, DirectCast(moDP, CNSDPBase).SymbolType)
        If oTP Is Nothing Then Exit Sub
        ' These exits come after the buffer was cleared, so a missing or mismatched plan leaves
        ' the stops buffer empty and the child graphs undrawn.
        If oTP.Periodicity <> DirectCast(moDP, CNSDPBase).Periodicity OrElse oTP.Compression <> DirectCast(moDP, CNSDPBase).Compression Then
            Exit Sub
        End If

        colPositionInfo = moTradePlanManager.GetPositionInfo(oTP, DirectCast(moDP, CNSDPBase))

        nLegIndex = oTP.UnderlyerLegID()
        oDisplaySettings = moTemplate.GetDisplaySettings()

        ' nRec2 is the completion bar; completed plans end every step's plot there, others at
        ' mnEndRec.
        If oTP.Completed Then
            nRec2 = COrderUtils.FindRecordByDate(DirectCast(moDP, CNSDPBase), oTP.CompletedDate)
        End If
        nRecColor = CUtility.ReverseColor(oDisplaySettings.LineColor(CHART_OPTIONS, COLOR_TPMARKERS_BROKERAGE, System.Drawing.Color.White.ToArgb())) Or enuColors.genuBlack
        ' Steps 0 through the current step, inclusive.
        For nStep = 0 To oTP.CurrentStep
            oStep = oTP.Steps(nStep)
            If oTP.Completed Then
                nRec3 = nRec2
            Else
                nRec3 = mnEndRec
            End If

            ' For a started step, the end record becomes the earliest record at which a condition
            ' was satisfied, ignoring dates not found or past the current end; an end of 120 with
            ' conditions satisfied at 110 and 130 gives 110.
            If oStep.Started Then
                For Each oCondition In oStep.Conditions
                    nEndDateRec = nRec3
                    nRec3 = COrderUtils.FindRecordByDate(DirectCast(moDP, CNSDPBase), oCondition.DateSatisfied)
                    If nRec3 > nEndDateRec Or nRec3 < 0 Then nRec3 = nEndDateRec

                Next
                If nRec3 < 0 Then nRec3 = mnEndRec
                For Each oCondition In oStep.Conditions
                    ' Stop conditions start at the record of their last change when that is at or
                    ' after the step start, using the changed entry; otherwise at the step start,
                    ' and steps after the first take the recent order level as entry.
                    If oCondition.ConditionType = ITradeCondition.enuConditionType.enuStopCondition OrElse oCondition.ConditionType = ITradeCondition.enuConditionType.enuStopOnlyCondition Then
                        oStoredSignals = New CSignals()
                        If oStep.Started AndAlso oCondition.DateModified >= oStep.StartDate Then
                            nRec1 = COrderUtils.FindRecordByDate(DirectCast(moDP, CNSDPBase), oCondition.DateModified)
                            fEntry = CType(oCondition.ModifiedEntry, Single)
                        Else
                            nRec1 = COrderUtils.FindRecordByDate(DirectCast(moDP, CNSDPBase), oStep.StartDate)
                            If nStep > 0 Then
                                fEntry = CType(oTP.GetRecentOrderLevel(nLegIndex, DirectCast(moDP, CNSDPBase), mnEndRec), Single)
                            End If
                        End If
                        ' An entry signal by side at the start and an exit at the end record are
                        ' plotted only when the start exists and does not lie after the end.
                        If nRec1 >= 0 And nRec3 >= nRec1 Then
                            If oTP.LongSide Then
                                enuSignal = enuSignals.enuBuySymbolSignal
                            Else
                                enuSignal = enuSignals.enuSellSignal
                            End If
                            oStoredSignals.AddSignal(enuSignal, CType(fEntry, Single), nRec1, colPositionInfo.ToArray)
                            oStoredSignals.AddSignal(enuSignals.enuExitSignal, nRec3)
                            oCondition.Plot(DirectCast(moDP, CNSDPBase), oStoredSignals, moOTUtility.IndicatorLib, moPlot, oDisplaySettings, Nothing, Nothing)
                        End If
                        oStoredSignals.Reset()
                    End If
                Next
            End If
        Next

        ' A completed plan whose completion bar was found gets a vertical marker from that bar's
        ' high to its low in the display-settings marker color.
        If oTP.Completed AndAlso nRec2 >= 0 Then
            moPlot.PlotPriceVerticalMarker(nRec2, DirectCast(moDP, CNSDPBase).High(nRec2), DirectCast(moDP, CNSDPBase).Low(nRec2), ColorTranslator.ToOle(System.Drawing.Color.FromArgb(nRecColor)), enuLineStyle.genuLineSolid, 1)
        End If
        ' Child graphs draw after the stops, with the rectangle and records Draw received.
        For Each oG In mcolGraphs.Values
            oG.Draw(fOri_X, fOri_Y, fWidth, fHeight, nStartRec, nEndRec)
        Next

    End Sub

    ''' <summary>
    ''' Paints every marker buffer, then the stop and option-curve buffers, skipping handles of 0;
    ''' does nothing before the first layout pass created the array.
    ''' </summary>
    Friend Sub DrawBuffers()
        Dim oChevronInfo As TypeTradingChevron
        If moPicture Is Nothing Or matTradingChevron Is Nothing Then Exit Sub
        For Each oChevronInfo In matTradingChevron
            With oChevronInfo
                If .nBuffer <> 0 Then moPicture.DrawBuffer(.nBuffer)
            End With
        Next
        If mnStopsBuffer <> 0 Then moPicture.DrawBuffer(mnStopsBuffer)
        If mnOptionCurvesBuffer <> 0 Then moPicture.DrawBuffer(mnOptionCurvesBuffer)
    End Sub

#End Region

#Region " Mouse "

    ''' <summary>
    ''' Exposes whether a marker is being dragged in the current mouse sequence.
    ''' </summary>
    Friend ReadOnly Property Dragging() As Boolean
        Get
            Dragging = mbDragging
        End Get
    End Property

    ''' <summary>Whether the last draw put a marker into the chart's marker column.</summary>
    Public ReadOnly Property MarkerDrawn() As Boolean
        Get
            MarkerDrawn = mbMarkerDrawn
        End Get
    End Property

#End Region

#Region " Option Curves "

    ''' <summary>
    ''' Filters one curve's points: non-positive values and repeats of the last accepted TBO are
    ''' dropped, and the rest are kept when their date is not before dStartDisplayDate. Kept values
    ''' go to afStockPrices and their chart positions to afX; returns whether any point was kept,
    ''' leaving the outputs untouched otherwise.
    ''' </summary>
    Private Function OptionCurvesPreparation(ByVal dStartDisplayDate As Date, _
                                             ByVal afCurves() As Single, _
                                             ByVal afTBOs() As Single, _
                                             ByVal oDailyDP As COTDPBase, _
                                             ByVal oDP As COTDPBase, _
                            Optional ByRef afX() As Single = Nothing, _
                            Optional ByRef afStockPrices() As Single = Nothing) As Boolean

        Dim nTBOtoStartSearch As Integer
        Dim bFound As Boolean
        Dim dDate As Date
        Dim nTBO As Single
        Dim fIntradayTBO As Single
        Dim nNewTBO As Integer
        Dim oX As New ArrayList

        Dim oStockPrices As New ArrayList

        'This function determines whether the daily/weekly/monthly (but not intraday) curve points should be drawn or not.
        nTBOtoStartSearch = oDailyDP.TBO(oDailyDP.FindRecordByDate(dStartDisplayDate))

        ' nTBO tracks the last accepted TBO and starts at 0.
        For nNewTBO = 0 To afCurves.Length - 1
            If afCurves(nNewTBO) > 0 AndAlso nTBO <> afTBOs(nNewTBO) Then
                bFound = False
                ' Weekly charts with a compression other than 1 compare the TBO directly against
                ' the start TBO without a date conversion.
                If oDP.Periodicity = enuPeriodicity.genuWeekly AndAlso oDP.Compression <> 1 Then
                    fIntradayTBO = afTBOs(nNewTBO)
                    bFound = (fIntradayTBO >= nTBOtoStartSearch)
                Else
                    Dim nCvtTBO As Integer
                    ' Fractional TBOs are rounded up: 730.4 becomes 731, while 730 stays 730.
                    If Fix(afTBOs(nNewTBO)) <> afTBOs(nNewTBO) Then
                        nCvtTBO = CInt(Fix(afTBOs(nNewTBO))) + 1
                    Else
                        nCvtTBO = CInt(afTBOs(nNewTBO))
                    End If

                    ' The TBO is converted to a date through the daily series as weekly with
                    ' compression 1, and only dates valid in the chart's trade period are used.
                    dDate = oDailyDP.ConvertTBOToDate(nCvtTBO, enuPeriodicity.genuWeekly, 1)
                    If oDP.TradePeriodPC.IsValidDate(dDate) Then
                        fIntradayTBO = oDP.ConvertDateToTBO(dDate, oDP.Periodicity, oDP.Compression)
                        'We check if the last record is present in the month that the first record has
                        'if it is, then don't display the spread curves that extend beyond the last record
                        'Notice that in weekly, even real dates seem to be being converted (presumably with their weekly TBO's) to
                        'monthly records.  This means that we are okay here, but for weekly data, if all of the days in the last week are
                        'in the past month, we also will not display spread curves that go beyond the last record, and will not display
                        'the last week's data.
                        If dDate.Date = oDP.Date(CTradePlanUtils.GetLastRec(oDP)).Date Then
                            ' A point on the last bar's date is placed at the start display date;
                            ' on minute charts it is kept only when the last bar plus one
                            ' compression interval reaches that date, and on other charts it is
                            ' not kept.
                            fIntradayTBO = oDP.ConvertDateToTBO(dStartDisplayDate, oDP.Periodicity, oDP.Compression)
                            If oDP.Periodicity = enuPeriodicity.genu1Minute Then
                                bFound = oDP.Date(CTradePlanUtils.GetLastRec(oDP)).AddMinutes(oDP.Compression) >= dStartDisplayDate
                            End If
                        Else
                            fIntradayTBO = oDP.ConvertDateToTBO(dDate, oDP.Periodicity, oDP.Compression)
                            bFound = dDate >= dStartDisplayDate
                        End If
                    End If
                End If

                ' Accepted points record their TBO so a following point with the same TBO is
                ' dropped.
                If bFound Then
                    oStockPrices.Add(afCurves(nNewTBO))
                    oX.Add(fIntradayTBO)
                    nTBO = afTBOs(nNewTBO)
                End If
            End If
        Next

        If oX.Count > 0 Then
            afStockPrices = CType(oStockPrices.ToArray(GetType(Single)), Single())
            afX = CType(oX.ToArray(GetType(Single)), Single())
        End If

        OptionCurvesPreparation = (oX.Count > 0)

    End Function

    ''' <summary>
    ''' Computes option profit/loss curves for the plan's positions on the daily traded series and
    ''' draws them into their own buffer, colored by gain against the entry value. Skipped without a
    ''' template, options authorization or option support on the series, or outside the three
    ''' broker-related trading modes listed.
    ''' </summary>
    Friend Sub DrawOptionCurvesIntoBuffer(ByVal tStateInfo As ITradePlan.TypeTradePlanState)

        Dim afCurves() As Single
        Dim afTBOs() As Single
        Dim afX() As Single
        Dim afStockPrices() As Single
        Dim bPointsIntraday As Boolean
        Dim fLevel As Single
        Dim e As tScale
        Dim nColorText As Integer
        Dim nLineColor() As Integer
        Dim nTBOintercept As Integer
        Dim dInterceptDate As Date
        Dim nX2 As Single
        Dim oCalculation As CCalculationsBase
        Dim oOptionDP As COTDPBase
        Dim sCurveName As String
        Dim nTextAt As Integer
        Dim fStockPrice As Single

        Dim oFont As stdole.Font = CType(moFont, stdole.Font)

        If moTemplate Is Nothing Then Exit Sub
        If Not goSecurity.AuthorizedOptionsModule() Then Exit Sub
        If Not DirectCast(moDP, CNSDPBase).SupportsOptions Then Exit Sub
        If goGlobals.Mode <> enuMode.enuModeTrading AndAlso goGlobals.Mode <> enuMode.enuModeTrainingBroker AndAlso goGlobals.Mode <> enuMode.enuModeReviewBroker Then Exit Sub

        nColorText = CUtility.ReverseColor(moTemplate.ColorText)

        ' Created once and cleared each draw, so an early exit below leaves the buffer empty.
        If mnOptionCurvesBuffer = 0 Then mnOptionCurvesBuffer = moPicture.CreateBuffer(Me, enuZOrder.genuZOrderChartAndDataPanel, "OptionCurves")
        moPicture.ClearBuffer(mnOptionCurvesBuffer)
        moPicture.EnableBuffer(mnOptionCurvesBuffer, True, 0)

        oOptionDP = CType(DirectCast(moDP, CNSDPBase).GetDP(enuDPConfirmation.genuDPTraded, enuPeriodicity.genuDaily, 1), COTDPBase)
        If oOptionDP IsNot Nothing Then
            If DirectCast(oOptionDP, CNSDPBase).NumRec <= 0 Then Exit Sub

            ' Stops unless positions exist, an option is among them and the calculation produced
            ' arrays.
            If Not CreateOptionCurves(tStateInfo.colPositions, oOptionDP, CType(moDP, COTDPBase), tStateInfo, oCalculation) Then Exit Sub
            If oCalculation Is Nothing Then Exit Sub
            If oCalculation.NumArrays = 0 Then Exit Sub

            'Here we draw the line
            afX = oCalculation.OptionCurvesValues

            ' Chart pictures take curve colors and the label font from their template; other
            ' pictures use the green, yellow and red system colors.
            If TypeOf (moPicture) Is CChart Then
                Dim oChart As CChart = CType(moPicture, CChart)
                Dim colors As CChartTemplate = oChart.Template
                oFont = colors.ChevronFont
                nLineColor = New Integer() {CUtility.ReverseColor(colors.ColorOptionCurveGain), _
                                          CUtility.ReverseColor(colors.ColorOptionCurveBreakeven), _
                                          CUtility.ReverseColor(colors.ColorOptionCurveLoss)}
            Else
                nLineColor = New Integer(2) {ColorTranslator.ToOle(System.Drawing.Color.Green), _
                                          ColorTranslator.ToOle(System.Drawing.Color.Yellow), _
                                          ColorTranslator.ToOle(System.Drawing.Color.Red)}
            End If

            moPicture.DrawScale = enuScaleTypes.enuScaleDevice
            moPicture.GetScaleInfo(moPicture.DrawScale, True, e.fOriginX, e.fOriginY, e.fWidth, e.fHeight)

            ' fLevel converts the top of the scale from user to device and back; label placement
            ' compares the first point against it.
            fLevel = moPicture.YUserToDev(e.fOriginY + e.fHeight, enuScaleTypes.enuScaleDevice)
            fLevel = moPicture.YDevToUser(fLevel, enuScaleTypes.enuScaleDevice)

            ' The calculation holds N curve arrays followed by N matching TBO arrays;
            ' BooleanValue(N + i) flags intraday points and BooleanValue(i) selects a line width
            ' of 2.
            For nTBOintercept = 0 To oCalculation.NumArrays - 1
                afCurves = oCalculation.ArraySingleData(nTBOintercept)
                afTBOs = oCalculation.ArraySingleData(nTBOintercept + oCalculation.NumArrays)
                If OptionCurvesPreparation(goGlobals.OT_Now(), afCurves, afTBOs, oOptionDP, CType(moDP, COTDPBase), afStockPrices, afX) Then
                    If afStockPrices.Length > 1 Then
                        bPointsIntraday = oCalculation.BooleanValue(oCalculation.NumArrays + nTBOintercept)
                        ' On non-intraday charts, curves whose points are flagged intraday are
                        ' skipped.
                        If CPeriod.IsIntradayPeriodicity(DirectCast(moDP, CNSDPBase).Periodicity) OrElse (Not CPeriod.IsIntradayPeriodicity(DirectCast(moDP, CNSDPBase).Periodicity) AndAlso Not bPointsIntraday) Then
                            Dim nColor As Integer
                            ' Colors by the curve value minus the position value at entry, beyond
                            ' plus or minus 0.02: 1.05 against 1.00 gives +0.05 and the first
                            ' color, 0.97 the third, and 1.01 the middle one.
                            If oCalculation.SingleData(nTBOintercept) - oCalculation.OptionCurveSettings.fPositionValueAtEntry > 0.02 Then
                                nColor = nLineColor(0)
                            ElseIf oCalculation.SingleData(nTBOintercept) - oCalculation.OptionCurveSettings.fPositionValueAtEntry < -0.02 Then
                                nColor = nLineColor(2)
                            Else
                                nColor = nLineColor(1)
                            End If
                            sCurveName = oCalculation.ArrayName(nTBOintercept)
                            ' The name is drawn at the first, middle or last point by the justify
                            ' setting; the middle is CInt((n - 1) / 2), so 5 points give index 2.
                            If afStockPrices(0) < fLevel Then
                                Select Case tStateInfo.nOptionLabelJustify
                                    Case IOptionFinderSettings.enuOptionLabelJustify.genuOptionLabelJustifyLeft
                                        nTextAt = 0
                                    Case IOptionFinderSettings.enuOptionLabelJustify.genuOptionLabelJustifyCenter
                                        nTextAt = CInt((afStockPrices.Length - 1) / 2)
                                    Case IOptionFinderSettings.enuOptionLabelJustify.genuOptionLabelJustifyRight
                                        nTextAt = afStockPrices.Length - 1
                                    Case Else

                                End Select
                                moPicture.Text(sCurveName, CType(afStockPrices(nTextAt) + 0.1, System.Single), CType(afX(nTextAt), System.Single), _
                                CType(0, System.Single), CType(0, System.Single), nColorText, oFont)
                            End If
                            ' The wider line applies to this curve only; the width is set back to
                            ' 1 after it is drawn.
                            If oCalculation.BooleanValue(nTBOintercept) Then moPicture.LineWidth = 2
                            ' Minute charts draw segment by segment; other charts draw one
                            ' polyline that may extend into the margin.
                            If DirectCast(moDP, CNSDPBase).Periodicity = enuPeriodicity.genu1Minute Then
                                For nX2 = 0 To afStockPrices.Length - 2
                                    moPicture.Line(0, afStockPrices(nX2), afX(nX2), afStockPrices(nX2 + 1), afX(nX2), nColor)
                                Next
                            Else
                                moPicture.PolyLineIntoMargin(afStockPrices, afX, afStockPrices.Length, nColor)
                            End If
                            moPicture.LineWidth = 1
                        End If
                    End If
                End If
            Next nTBOintercept

        End If

    End Sub

    ''' <summary>
    ''' Sets up and runs the option curve calculation on the daily series. Returns False with no
    ''' positions, no step records, no option among the positions, or a positive chart date offset;
    ''' in the two modes tested first it also returns False when no record matches the current time.
    ''' </summary>
    Private Function CreateOptionCurves(ByVal colPositions As List(Of CPositionInfo), _
                                        ByVal oDailyDP As COTDPBase, _
                                        ByVal oDP As COTDPBase, _
                                        ByVal tStateInfo As ITradePlan.TypeTradePlanState, _
           ByRef oCalc As CCalculationsBase) As Boolean

        Dim tSettings As TypeOptionCurvesInfo
        Dim nPos As Integer
        Dim bIsOptionOrSpread As Boolean
        Dim nTBOtoCompare As Integer
        Dim nStartDateRec As Integer
        
        If colPositions Is Nothing OrElse colPositions.Count <= 0 Then Return False
        If tStateInfo.anStepRecs Is Nothing Then Return False

        If goGlobals.Mode = enuMode.enuModeTrainingBroker OrElse goGlobals.Mode = enuMode.enuModeReviewBroker Then
            nTBOtoCompare = oDP.FindRecordByDate(goGlobals.OT_Now)
            If nTBOtoCompare < 0 Then Exit Function
        Else
            nTBOtoCompare = oDP.NumRec - 1
        End If

        ' The start date comes from the first step's record, or the last record when that one is
        ' out of range; -1 with 500 records gives record 499.
        nStartDateRec = tStateInfo.anStepRecs(0)
        If nStartDateRec < 0 OrElse nStartDateRec > oDP.NumRec - 1 Then nStartDateRec = oDP.NumRec - 1

        'removed this condition to the caller
        'Was only drawing option curves if chart was displaying >= to daily.  This is bad.  Instead, draw option curves only if the system
        'is ending in an option.  CHA-850
        If TypeOf (moPicture) Is CChart AndAlso CType(moPicture, CChart).AdjustDateOffset > 0 Then Return False

        tSettings = New TypeOptionCurvesInfo
        With tSettings
            .colPositions = colPositions
            .fStockPrice = colPositions(0).StockPriceAtEntry
            .dStartDate = oDP.Date(nStartDateRec)
            .bDrawFixedLoss = tStateInfo.bLossCurve
            .bDrawFixedProfit = tStateInfo.bProfitCurve
            .fFixedLoss = tStateInfo.fLossCurve
            .fFixedProfit = tStateInfo.fProfitCurve
            .fCommissionPerContract = tStateInfo.fCurveCommissions
            .bLabelPercGain = tStateInfo.bCurveLabelsPercent
            .bLabelPoints = tStateInfo.bCurveLabelsPoints
            .bLabelTotalGain = tStateInfo.bCurveLabelsTotalGain
            .dMultiplierDate = tStateInfo.dMultiplierDate
            .bDirty = True
        End With

        ' At least one position must be an option for curves to be computed.
        For nPos = 0 To colPositions.Count - 1
            If (Not bIsOptionOrSpread AndAlso (colPositions(nPos).SymbolType = enuSymbolType.enuOption)) Then bIsOptionOrSpread = True
        Next
        If Not bIsOptionOrSpread Then Return False

        ' The calculation is fetched from the daily series, given the settings and computed from
        ' record 0.
        oCalc = oDailyDP.GetDPCalculation(enuDPCalculationType.enuDPCalcTypeOptionProfileLossCurvesPTF, enuTerm.genuTermAverage, Nothing)
        oCalc.OptionCurveSettings = tSettings
        oCalc.Calculate(oDailyDP, 0)

        Return True

    End Function

    ''' <summary>
    ''' Replaces the settings on the series' "Option Profile/Loss Curves" calculation and recomputes
    ''' it only when bDirty is True; nothing happens when that calculation is not found.
    ''' </summary>
    Public Sub RecalculateCurves(ByVal tSettings As TypeOptionCurvesInfo, ByVal bDirty As Boolean, ByVal oDp As COTDPBase)

        Dim oDummyCalculation As CCalculationsBase
        Dim sMethodName As String = String.Empty

        Try
            oDummyCalculation = CType(oDp.GetCalculation("Option Profile/Loss Curves"), CCalculationsBase)
            If oDummyCalculation Is Nothing Then Return
            oDummyCalculation.OptionCurveSettings = tSettings
            If bDirty Then oDummyCalculation.Calculate(oDp, 0)
        Catch oEx As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sMethodName)
            modOTError.LogError(oEx, Err.Number, Err.Description, oEx.StackTrace & ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sMethodName, False)
        End Try


    End Sub

#End Region

#Region " Interface wrappers "
    ''' <summary>
    ''' Frees every marker buffer and the stop and curve buffers, zeroing each handle so the draw
    ''' code creates new ones; with no picture nothing is freed.
    ''' </summary>
    Private Sub DestroyBuffers()
        Dim nChevron As Integer
        If moPicture Is Nothing Then Exit Sub
        If Not matTradingChevron Is Nothing Then
            For nChevron = 0 To matTradingChevron.Length - 1
                If matTradingChevron(nChevron).nBuffer <> 0 Then
                    moPicture.DestroyBuffer(matTradingChevron(nChevron).nBuffer)
                    matTradingChevron(nChevron).nBuffer = 0
                End If
            Next
        End If
        If mnStopsBuffer <> 0 Then
            moPicture.DestroyBuffer(mnStopsBuffer)
            mnStopsBuffer = 0
        End If
        If mnOptionCurvesBuffer <> 0 Then
            moPicture.DestroyBuffer(mnOptionCurvesBuffer)
            mnOptionCurvesBuffer = 0
        End If
    End Sub
#End Region

End Class
