' Computes the money zone high and low levels from a given entry record. It builds a CMoneyZone,
' copies selected caller parameters into it, and asks it for entry filter data, which fills
' afMZHigh and afMZLow.
Option Strict Off
Option Explicit On

Module modGeneral
	'main windows class we use for interfacing with mouse device
    Friend goMouse As DravoNo.INSMouse


    Public Const VBTRACETXTFILE As String = "MoneyZone2.txt"


    Friend Function GetMZLevels(ByVal oDp As DravoNo.CNSDPBase, ByVal oIndicators As DravoNo.CIndicatorLibBase, ByVal bPlot As Boolean, ByVal oPlot As DravoNo.CSystemPlotBase, ByVal nEntryRec As Integer, ByVal afParams() As Single, ByRef afMZHigh() As Single, ByRef afMZLow() As Single) As Boolean

        Dim oMZ As New CMoneyZone
        Dim lIndex As Integer

        If oMZ Is Nothing Then
            Exit Function
        End If

        'set the parameters that the function uses
        For lIndex = 0 To 3
            oMZ.ParameterValue(lIndex) = afParams(lIndex)
        Next lIndex

        oMZ.ParameterValue(oMZ.NumParameters - 1) = 100

        ' Slot 4 takes afParams(6), so afParams needs at least seven entries.
        oMZ.ParameterValue(4) = afParams(6)

        Dim bDone As Boolean

        ' On failure the function returns its default False; bDone is not read afterwards.
        If Not oMZ.GetEntryFilterDataWithStartRec(oDp, nEntryRec, oIndicators, afMZHigh, afMZLow, bDone) Then
            Exit Function
        End If

        oMZ = Nothing

        GetMZLevels = True
    End Function


End Module
