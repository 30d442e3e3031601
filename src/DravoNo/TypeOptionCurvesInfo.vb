Imports System.Runtime.InteropServices
''' <summary>
'''  Position information that is reported back to the plotting program from the Option Finder Dialog to be drawn in the chart
''' </summary>
''' <remarks></remarks>
<Guid("43F5E0D8-6C4C-4D13-B983-5ECEDBCDB442")> _
<StructLayout(LayoutKind.Sequential)> _
Public Structure TypeOptionCurvesInfo
    ''' <summary>
    ''' List is a reference type. It starts as Nothing, and copies of this structure share the same
    ''' list.
    ''' </summary>
    Dim colPositions As List(Of CPositionInfo)
    Dim fStockPrice As Single
    Dim fPositionValueAtEntry As Single 'All positions in the colPositions collection have the same value
    ''' <summary>
    ''' Left unassigned, the start and end dates hold Date.MinValue.
    ''' </summary>
    Dim dStartDate As Date
    Dim dEndDate As Date
    Dim bDirty As Boolean
    Dim fCommissionPerContract As Single
    Dim dMultiplierDate As Date
    Dim bDrawFixedLoss As Boolean
    Dim fFixedLoss As Single
    Dim bDrawFixedProfit As Boolean
    Dim fFixedProfit As Single
    Dim bLabelPercGain As Boolean
    Dim bLabelPoints As Boolean
    Dim bLabelTotalGain As Boolean
    Dim nOptionLabelJustify As IOptionFinderSettings.enuOptionLabelJustify
End Structure
