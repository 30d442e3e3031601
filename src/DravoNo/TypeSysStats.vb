Imports System.Runtime.InteropServices
''' <summary>
''' A group of system performance related statistics that are used in multiple structures
''' </summary>
''' <remarks></remarks>
<Guid("A35A8C9D-24BE-4698-AB29-6245D1213A5E")> _
Public Structure TypeSysStats
    ''' <summary>
    ''' The array starts as Nothing and is shared, not copied, when this structure is copied.
    ''' </summary>
    Public resParm() As Single 'array of individual profitability
    'long variables below are 4 bytes each based in common.dot
    Public nl As Integer 'number of longs
    Public pl As Integer 'number of profitable longs
    Public lpp As Single 'longs profitability percentage
    Public ns As Integer 'number of shorts
    Public ps As Integer 'number of profitable shorts
    Public spp As Single 'shorts profitability precentage
    Public fNet As Single
    Public fAPR As Single
    Public nDaysInMarket As Integer 'Number of days in market
    Public fAvgPerTrade As Single
    ''' <summary>
    ''' nHitRate holds a Short and nSigRate holds a Single; the n prefix does not imply an integer
    ''' here.
    ''' </summary>
    Public nHitRate As Short
    Public nSigRate As Single
    Public dBTEndDate As Date
End Structure
