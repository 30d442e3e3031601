' Stores a named pair of trade plans, one long and one short, together with a target, an options
' class and a CopyLong flag, so the pair can be saved, reloaded, cloned and later attached to a
' larger trade plan. FromBinary and ToBinary share one field order on a BinaryReader and
' BinaryWriter. When CopyLong is set, only the long plan is stored, and the short plan is rebuilt
' on load by cloning the long one and flipping its direction. SetTradeInfo pushes account and
' symbol details into both plans, and Validate checks the two plans in turn against an order
' support object. Setting TemplateName also sets TradePlanBase on whichever plans already exist.
Option Strict On
Option Explicit On

Imports System.IO
Imports DravoNo

''' ---------------------------------------------------------------------------------------------
''' <summary>
''' A class for saving and loading Trade Plans for later consumption.  Each TradePlanTemplate 
''' consists of a LONG and a SHORT Trade Plan.  Also included are various other bits
''' of information about the ITradePlan such that it can be created off an existing ITradePlan.
''' </summary>
''' ---------------------------------------------------------------------------------------------
Public Class CTradePlanTemplate
    Implements DravoNo.ITradePlanTemplate

    Private msTemplateName As String
    Private mnTarget As DravoNo.ITradePlanTemplate.enuTemplateTarget
    Private mnOptionsClass As DravoNo.ITradePlanTemplate.enuOptionsClass
    ''' <summary>
    ''' When True, the short plan is not stored separately and is derived from the long plan on
    ''' load.
    ''' </summary>
    Private mbCopyLong As Boolean
    Private moLongPlan As DravoNo.ITradePlan
    Private moShortPlan As DravoNo.ITradePlan

    Private mbStrategyBased As Boolean
    '*-----------------------------------------------------------------------------------------------*
    '* Method:   FromBinary                                                                          *
    '* Date:     12/26/13                                                                            *
    '*-----------------------------------------------------------------------------------------------*
    ''' <summary>
    ''' Unserialize and object from a stream of previously serialized object data.
    ''' </summary>
    ''' <param name="oReader"></param>
    ''' <remarks></remarks>
    Private Sub ITradePlanTemplate_FromBinary(ByVal sAccountName As String, ByVal sSymbol As String, _
                                     ByVal sCountry As String, ByVal sExchange As String, _
                                     ByVal nSymbolType As DravoNo.enuSymbolType, _
                                     ByVal nPeriodicity As DravoNo.enuPeriodicity, _
                                     ByVal nCompression As Short, _
                                     ByVal sTPExchange As String, _
                                     ByVal colStops As SortedList, _
                                     oOTUtility As DravoNo.IOTUtility, _
                                     ByVal oReader As BinaryReader) Implements DravoNo.ITradePlanTemplate.FromBinary

        With oReader
            ' These reads must match ToBinary exactly: two Int16 enum values, the name, the
            ' CopyLong flag, then plan data. Changing the order on either side corrupts every
            ' later read from the stream.
            mnTarget = CType(.ReadInt16(), DravoNo.ITradePlanTemplate.enuTemplateTarget)
            mnOptionsClass = CType(.ReadInt16(), DravoNo.ITradePlanTemplate.enuOptionsClass)
            msTemplateName = .ReadString
            mbCopyLong = .ReadBoolean
            ' The long plan is read first from the same reader. This leaves the stream positioned
            ' at the start of the short plan data when that data exists.
            moLongPlan = New CTradePlan()
            moLongPlan.FromBinary(sAccountName, sSymbol, sCountry, sExchange, nSymbolType, _
                nPeriodicity, nCompression, sTPExchange, colStops, oOTUtility, _
                oReader)
            moLongPlan.LongSide = True
            ' This fresh plan is replaced by the clone when CopyLong is True, and is filled from
            ' the stream only otherwise.
            moShortPlan = New CTradePlan()
            ' With CopyLong the stream holds no short plan, so the short side is built as a clone
            ' of the long plan with its order direction switched to sell short. Reading from the
            ' stream here instead would consume bytes that belong to whatever follows the
            ' template.
            If mbCopyLong Then
                moShortPlan = moLongPlan.Clone(colStops, oOTUtility)
                moShortPlan.SetPlanDirection(DravoNo.IOrder.enuOrderAction.OrderAction_SellShort)
                moShortPlan.LongSide = False
            Else
                moShortPlan.FromBinary(sAccountName, sSymbol, sCountry, sExchange, nSymbolType, _
                    nPeriodicity, nCompression, sTPExchange, colStops, oOTUtility, _
                    oReader)
            End If

            ' Both plans are set to close everything on completion and marked not started,
            ' whatever was stored. A loaded template therefore begins in an unstarted state.
            moLongPlan.CloseAllOnComplete = True
            moShortPlan.CloseAllOnComplete = True

            moLongPlan.Started = False
            moShortPlan.Started = False
        End With
    End Sub
    ''' <summary>
    ''' Writes what FromBinary reads: the target and options class as Int16, the name, the CopyLong
    ''' flag, the long plan, and the short plan only when CopyLong is False.
    ''' </summary>
    Private Sub ITradePlanTemplate_ToBinary(ByVal oWriter As BinaryWriter) Implements DravoNo.ITradePlanTemplate.ToBinary
        With oWriter
            .Write(CShort(mnTarget))
            .Write(CShort(mnOptionsClass))
            ' BinaryWriter.Write throws on a Nothing string, so a missing name is written as an
            ' empty string and reads back as empty rather than Nothing.
            .Write(If(msTemplateName, String.Empty))
            .Write(mbCopyLong)
            moLongPlan.ToBinary(oWriter)
            ' Skipping the short plan when CopyLong is True is what lets FromBinary rebuild it
            ' from the long plan. Both methods must test the same condition.
            If Not mbCopyLong Then
                moShortPlan.ToBinary(oWriter)
            End If
        End With
    End Sub

    '*-----------------------------------------------------------------------------------------------*
    '* Method:   Clone                                                                               *
    '* Date:     1/1/14                                                                              *
    '*-----------------------------------------------------------------------------------------------*
    ''' <summary>
    ''' Clones this template.
    ''' </summary>
    ''' <returns>Newly cloned ITradePlanTemplate object.</returns>
    ''' <remarks></remarks>
    Private Function ITradePlanTemplate_Clone(ByVal colStops As SortedList, ByVal oOTUtility As DravoNo.IOTUtility) As DravoNo.ITradePlanTemplate Implements DravoNo.ITradePlanTemplate.Clone

        ITradePlanTemplate_Clone = New CTradePlanTemplate()
        With ITradePlanTemplate_Clone
            .Target = mnTarget
            .OptionsClass = mnOptionsClass
            ' The new template has no plans yet at this point, so the TradePlanBase propagation in
            ' the TemplateName setter does nothing here.
            .TemplateName = msTemplateName
            .CopyLong = mbCopyLong
            .LongPlan = moLongPlan.Clone(colStops, oOTUtility)
            ' Both plans are cloned even when CopyLong is True, so the copy keeps the current
            ' short plan as it is rather than re-deriving it from the long one.
            .ShortPlan = moShortPlan.Clone(colStops, oOTUtility)
        End With
    End Function

    '*-----------------------------------------------------------------------------------------------*
    '* Method:   CompareTo                                                                           *
    '* Date:     12/27/13                                                                            *
    '*-----------------------------------------------------------------------------------------------*
    ''' <summary>
    ''' For the same reason that each Trade Plan must have a distinct base name, each template
    ''' must be distinctly named.  In this way, TradePlan consumption of a template has a simple
    ''' unique key with which to reference the template.
    ''' </summary>
    ''' <param name="oTemplate"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CompareTo(ByVal oTemplate As DravoNo.ITradePlanTemplate) As Integer

        ' Receives the native exception details gathered by the filter, so they can be included in
        ' the logged stack text.
        Dim sNative As String = String.Empty
        Try
            Dim n As Integer

            ' Fields are compared in a fixed order, and the first non-zero result is returned.
            ' Each comparison runs from oTemplate against this instance, so a negative result
            ' means oTemplate sorts first. Example: equal targets and options classes, with name
            ' "Alpha" in oTemplate and "Beta" here, give a negative value without the plans being
            ' compared.
            n = oTemplate.Target.CompareTo(mnTarget)
            If n <> 0 Then
                Return n
            End If

            n = oTemplate.OptionsClass.CompareTo(mnOptionsClass)
            If n <> 0 Then
                Return n
            End If

            n = oTemplate.TemplateName.CompareTo(msTemplateName)
            If n <> 0 Then
                Return n
            End If

            n = oTemplate.CopyLong.CompareTo(mbCopyLong)
            If n <> 0 Then
                Return n
            End If

            ' The False argument goes to both plan comparisons. The short plan's result is
            ' returned as is, so zero means every compared field matched.
            n = oTemplate.LongPlan.CompareTo(moLongPlan, False)
            If n <> 0 Then
                Return n
            End If

            n = oTemplate.ShortPlan.CompareTo(moShortPlan, False)

            Return n
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
            Throw
        End Try
    End Function

    '*-----------------------------------------------------------------------------------------------*
    '* Method:   SetTradeInfo                                                                        *
    '* Date:     12/27/13                                                                            *
    '*-----------------------------------------------------------------------------------------------*
    ''' <summary>
    ''' These tradeplans are made long enough to be very specific about their initial position in 
    ''' the market.  After they have been set up and validated they can be attached to a specific 
    ''' large TradePlan.  Setting these properties allows the template to be attached.
    ''' </summary>
    ''' <param name="sAccountName"></param>
    ''' <param name="fInitialQuantity"></param>
    ''' <param name="sSymbol"></param>
    ''' <param name="sCountry"></param>
    ''' <param name="sExchange"></param>
    ''' <param name="nSymbolType"></param>
    ''' <remarks></remarks>
    Private Sub SetTradeInfo(ByVal sAccountName As String, ByVal fInitialQuantity As Single, ByVal sSymbol As String, _
                            ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DravoNo.enuSymbolType, _
                            ByVal nPeriodicity As DravoNo.enuPeriodicity, ByVal nCompression As Short, _
                            ByVal sTPExchange As String) Implements DravoNo.ITradePlanTemplate.SetTradeInfo

        ' Both plans receive identical account, quantity, symbol and interval settings. Both plans
        ' must already exist, since neither is checked for Nothing here.
        moLongPlan.AccountName = sAccountName
        moLongPlan.InitialQuantity = fInitialQuantity
        moLongPlan.Symbol = sSymbol
        moLongPlan.Country = sCountry
        moLongPlan.Exchange = sExchange
        moLongPlan.SymbolType = nSymbolType
        moLongPlan.Periodicity = nPeriodicity
        moLongPlan.Compression = nCompression
        moLongPlan.TPExchange = sTPExchange

        moShortPlan.AccountName = sAccountName
        moShortPlan.InitialQuantity = fInitialQuantity
        moShortPlan.Symbol = sSymbol
        moShortPlan.Country = sCountry
        moShortPlan.Exchange = sExchange
        moShortPlan.SymbolType = nSymbolType
        moShortPlan.Periodicity = nPeriodicity
        moShortPlan.Compression = nCompression
        moShortPlan.TPExchange = sTPExchange
    End Sub

    '*-----------------------------------------------------------------------------------------------*
    '* Method:   Validate                                                                            *
    '* Date:     12/27/13                                                                            *
    '*-----------------------------------------------------------------------------------------------*
    ''' <summary>
    ''' Validate this Template.  A template is generally valid if the tradeplans it contains 
    ''' executes...even if they don't make sense based on how they will be used.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Validate(ByVal oOrderSupport As DravoNo.IOrderSupport, ByRef bOptionOrderWarning As Boolean, ByRef nError As DravoNo.ITradePlan.enuValidationError, ByRef sError As String) As Boolean Implements DravoNo.ITradePlanTemplate.Validate
        ' Each plan reports its own warning into these locals, which are combined only after both
        ' plans pass.
        Dim bLongWarning As Boolean
        Dim bShortWarning As Boolean

        ' PaperBased is set on the caller's order support object before any check, so the change
        ' stays on that object after this call returns.
        oOrderSupport.PaperBased = True
        ' Checks run in a fixed order and stop at the first failure: a missing long plan, a
        ' missing short plan, the long plan's own validation, then the short plan's. The short
        ' plan is never validated when the long one fails.
        If moLongPlan Is Nothing Then
            sError = TL("The Long TradePlan is not setup!") & vbCrLf & _
            TL("Please setup the Long TradePlan before saving template.")

            Return False
        ElseIf moShortPlan Is Nothing Then
            sError = TL("The Short TradePlan is not setup!") & vbCrLf & _
            TL("Please setup the Short TradePlan before saving template.")

            Return False
        ElseIf Not moLongPlan.Validate(oOrderSupport, bLongWarning, nError, sError) Then
            ' The side prefix is added only when the plan supplied a message, so an empty sError
            ' stays empty. nError keeps whatever the failing plan set.
            If sError IsNot Nothing AndAlso sError.Length > 0 Then
                sError = TL("An error was encountered in your Long TradePlan: ") & vbCrLf & sError
            End If

            Return False
        ElseIf Not moShortPlan.Validate(oOrderSupport, bShortWarning, nError, sError) Then
            If sError IsNot Nothing AndAlso sError.Length > 0 Then
                sError = TL("An error was encountered in your Short TradePlan: ") & vbCrLf & sError
            End If

            Return False
        End If

        ' The warning output is written only on success; on any failure it keeps the value the
        ' caller passed in.
        bOptionOrderWarning = bLongWarning OrElse bShortWarning
        Return True
    End Function

    ''' <summary>
    ''' Vaiiddate using base order support so we get the stratgey only orders etc.
    ''' </summary>
    ''' <param name="nError"></param>
    ''' <param name="sError"></param>
    ''' <returns></returns>
    Private Function ITradePlanTemplate_ValidateForStrategies(ByRef nError As ITradePlan.enuValidationError, ByRef sError As String) As Boolean Implements ITradePlanTemplate.ValidateForStrategies
        ' Nothing is passed for the ByRef warning argument, so the combined option order warning
        ' is discarded. Only the pass or fail result and the error outputs reach the caller.
        Dim oOrderSupport As DravoNo.IOrderSupport = EvveRen.COrderUtils.GetBaseOrderSupport
        Return Validate(oOrderSupport, Nothing, nError, sError)
    End Function

#Region "Properties"
    Private Property StrategyBased() As Boolean Implements DravoNo.ITradePlanTemplate.StrategyBased
        Get
            Return mbStrategyBased
        End Get
        Set(ByVal value As Boolean)
            mbStrategyBased = value
        End Set
    End Property

    Private Property Target() As DravoNo.ITradePlanTemplate.enuTemplateTarget Implements DravoNo.ITradePlanTemplate.Target
        Get
            Return mnTarget
        End Get
        Set(ByVal value As DravoNo.ITradePlanTemplate.enuTemplateTarget)
            mnTarget = value
        End Set
    End Property

    Private Property OptionsClass() As DravoNo.ITradePlanTemplate.enuOptionsClass Implements DravoNo.ITradePlanTemplate.OptionsClass
        Get
            Return mnOptionsClass
        End Get
        Set(ByVal value As DravoNo.ITradePlanTemplate.enuOptionsClass)
            mnOptionsClass = value
        End Set
    End Property

    Private Property CopyLong() As Boolean Implements DravoNo.ITradePlanTemplate.CopyLong
        Get
            Return mbCopyLong
        End Get
        Set(ByVal value As Boolean)
            mbCopyLong = value
        End Set
    End Property

    Private Property TemplateName() As String Implements DravoNo.ITradePlanTemplate.TemplateName
        Get
            Return msTemplateName
        End Get
        Set(ByVal value As String)
            ' The name also becomes the TradePlanBase of each plan already present. Plans assigned
            ' later through LongPlan or ShortPlan do not pick it up.
            msTemplateName = value
            If moLongPlan IsNot Nothing Then
                moLongPlan.TradePlanBase = msTemplateName
            End If

            If moShortPlan IsNot Nothing Then
                moShortPlan.TradePlanBase = msTemplateName
            End If
        End Set
    End Property

    Private Property LongPlan() As DravoNo.ITradePlan Implements DravoNo.ITradePlanTemplate.LongPlan
        Get
            Return moLongPlan
        End Get
        Set(ByVal value As DravoNo.ITradePlan)
            ' Stores the given plan object directly, with no change to its direction, LongSide or
            ' TradePlanBase.
            moLongPlan = value
        End Set
    End Property

    Private Property ShortPlan() As DravoNo.ITradePlan Implements DravoNo.ITradePlanTemplate.ShortPlan
        Get
            Return moShortPlan
        End Get
        Set(ByVal value As DravoNo.ITradePlan)
            moShortPlan = value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Maps the options class to a display label, and any value other than the two named classes
    ''' gives "Unknown". An exception accepted by the error filter is logged and not rethrown, in
    ''' which case the function returns Nothing.
    ''' </summary>
    Public Shared Function OptionsClassToString(ByVal nOptionClass As DravoNo.ITradePlanTemplate.enuOptionsClass) As String

        Dim sNative As String = String.Empty
        Try
            Select Case nOptionClass
                Case DravoNo.ITradePlanTemplate.enuOptionsClass.OptionsClass_Bullish_Bearish
                    OptionsClassToString = "Bullish\Bearish"
                Case DravoNo.ITradePlanTemplate.enuOptionsClass.OptionsClass_Neutral
                    OptionsClassToString = "Neutral"
                Case Else
                    OptionsClassToString = "Unknown"
            End Select
        Catch ex As Exception When DravoNo.modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNative)
            DravoNo.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNative, False)
        End Try
    End Function
End Class
