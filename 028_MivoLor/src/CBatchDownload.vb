Option Explicit On
Option Strict On
Imports DravoNo
Imports System.Runtime.InteropServices
Imports VTUtility100.CUtility

<ComClass("5140AA48-51A9-42FC-8439-649B66CF2A55", "9A2C7C01-5B90-4FE9-8F15-E19FC7FBD151", "01F52A90-F1F9-4490-9B50-AEC47E252173"), _
 Guid("5140AA48-51A9-42FC-8439-649B66CF2A55"), _
 ComSourceInterfaces("MivoLor.CBatchDownload+__CBatchDownload")> _
Public Class CBatchDownload
    Implements IOmniDataBatchDownload

    ''' <summary>
    ''' Carries one history update's parameters with the async result given to the callback.
    ''' </summary>
    Private Class CASyncStateHistUpdate
        Inherits CNSAsyncResult

        Public Sub New(ByVal oState As Object, ByVal oCallback As AsyncCallback, _
                  ByVal nSymbolType As enuSymbolType, ByVal bData As Boolean, _
                  ByVal dProgressFraction As Double, ByVal dUpdateDate As DateTime)
            MyBase.New(oState, oCallback)

            mnSymbolType = nSymbolType
            mbData = bData
            mdProgressFraction = dProgressFraction
            mdUpdateDate = dUpdateDate
        End Sub
        Public ReadOnly Property SymbolType() As enuSymbolType
            Get
                Return mnSymbolType
            End Get
        End Property
        Public ReadOnly Property Data() As Boolean
            Get
                Return mbData
            End Get
        End Property
        Public ReadOnly Property ProgressFraction() As Double
            Get
                Return mdProgressFraction
            End Get
        End Property
        Public ReadOnly Property UpdateDate() As DateTime
            Get
                Return mdUpdateDate
            End Get
        End Property
        Public Overloads Sub Dispose()

        End Sub
        Private mnSymbolType As enuSymbolType
        Private mbData As Boolean
        Private mdProgressFraction As Double
        Private mdUpdateDate As DateTime
    End Class
    Private Class CDownloadStatus
        Public moReader As IOmniDBDownload
        Public mtStream As TypeDownloadStream
        Public mtBatchSymbol As TypeBatchDownloadSymbol
        Public mbFirstData As Boolean
        Public mdLastDataTime As DateTime
        Public mnComputerID As Integer
        Public mnSoftwareID As Integer
        Public mbNotEligible As Boolean
    End Class
    Private Class CMultiBars
        Sub New(ByVal tSymbol As TypeSymbol, ByVal nCapacity As Integer)

            mtSymbol = tSymbol
            mnCapacity = nCapacity
            mnNumBars = 0
            ' A VB upper bound is inclusive, so this allocates exactly nCapacity slots.
            ReDim matBars(nCapacity - 1)

        End Sub
        Public ReadOnly Property Symbol() As TypeSymbol
            Get
                Return mtSymbol
            End Get
        End Property
        Public ReadOnly Property NumBars() As Integer
            Get
                Return mnNumBars
            End Get
        End Property
        ''' <summary>
        ''' Returns the whole backing array, including unused slots, so callers must stop at
        ''' NumBars. Growth replaces the array, so a reference fetched earlier stops seeing new
        ''' bars.
        ''' </summary>
        Public ReadOnly Property Bars() As TypeBar()
            Get
                Return matBars
            End Get
        End Property

        Public Sub AddBar(ByVal tBar As TypeBar, ByVal bSort As Boolean)

            ' When the array is full it grows by the initial capacity, not by doubling. With a
            ' capacity of 100, the 101st bar enlarges it to 200 elements.
            If mnNumBars >= matBars.Length Then ReDim Preserve matBars(mnNumBars + mnCapacity)

            matBars(mnNumBars) = tBar
            mnNumBars += 1


            If bSort Then
                ' Only the filled slots are sorted, so the unused default entries past NumBars
                ' stay at the end. Sorting needs TypeBar to be comparable.
                If mnNumBars > 0 Then Array.Sort(matBars, 0, mnNumBars)
            End If

        End Sub

        Private mtSymbol As TypeSymbol
        Private mnCapacity As Integer
        Private mnNumBars As Integer

        Private matBars() As TypeBar
    End Class
End Class
