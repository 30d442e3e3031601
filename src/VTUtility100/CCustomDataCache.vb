' Caches another symbol's open, high, low, close and volume bars as Single arrays aligned to the
' bar dates of a reference data provider, oDP. The cache is nested: oDP's symbol key, then the
' requested symbol with periodicity and compression, then the date range of oDP's first and last
' bars, then a DataArrays with one array per field. GetData looks entries up under a lock, loads
' through GetDPExEx outside it, aligns through AlignFloatData and stores under the lock again.
' Entries stored less than two minutes ago are returned directly; older ones are reused if the
' loaded provider's LastUpdated has not changed.
Imports DravoNo.modOTError
Public Class CCustomDataCache

    ''' <summary>
    ''' Each value is a distinct bit so fields can be combined. enuFieldAll sets the low 31 bits,
    ''' which is 2147483647. Only Open, High, Low, Last and Volume are stored; Last maps to the
    ''' close array, and Close (the name the measures use) is its synonym.
    ''' </summary>
    Enum enuField
        enuFieldOpen = 2 ^ 0
        enuFieldHigh = 2 ^ 1
        enuFieldLow = 2 ^ 2
        enuFieldLast = 2 ^ 3
        enuFieldPrevClose = 2 ^ 4
        enuFieldBid = 2 ^ 5
        enuFieldAsk = 2 ^ 6
        enuFieldVolume = 2 ^ 7
        enuFieldOpenInt = 2 ^ 8  'open interest
        enuFieldTradeSize = 2 ^ 9
        enuFieldBidSize = 2 ^ 10
        enuFieldAskSize = 2 ^ 11
        enuFieldBidExchange = 2 ^ 12
        enuFieldAskExchange = 2 ^ 13
        enuFieldTradeTime = 2 ^ 14
        enuField52WeekHigh = 2 ^ 15
        enuField52WeekLow = 2 ^ 16
        enuFieldNet = 2 ^ 17
        enuFieldNetPct = 2 ^ 18
        enuFieldBidIndicator = 2 ^ 19
        enuFieldSymbolType = 2 ^ 20
        enuFieldExLast = 2 ^ 21
        enuFieldClose = 2 ^ 22
        enuFieldBidTime = 2 ^ 23
        enuFieldAskTime = 2 ^ 24
        enuFieldAll = 2 ^ 31 - 1
        Close = enuFieldLast
    End Enum

    ''' <summary>
    ''' Holds the DataArrays for each date-range key of one period, matched ignoring case under the
    ''' current culture.
    ''' </summary>
    Private Class DataArraysPC
        Public Data As Dictionary(Of String, DataArrays) = New Dictionary(Of String, DataArrays)(StringComparer.CurrentCultureIgnoreCase)
    End Class

    ''' <summary>
    ''' Each stored field has an array and two times: the local time it was stored, and the
    ''' provider's LastUpdated at that moment.
    ''' </summary>
    Private Class DataArrays
        Friend afClose() As Single
        Friend dCloseUpdated As DateTime
        Friend dCloseDPUpdated As DateTime
        Friend afHigh() As Single
        Friend dHighUpdated As DateTime
        Friend dHighDPUpdated As DateTime
        Friend afLow() As Single
        Friend dLowUpdated As DateTime
        Friend dLowDPUpdated As DateTime
        Friend afOpen() As Single
        Friend dOpenUpdated As DateTime
        Friend dOpenDPUpdated As DateTime
        Friend afVolume() As Single
        Friend dVolumeUpdated As DateTime
        Friend dVolumeDPUpdated As DateTime

        ''' <summary>
        ''' enuFieldClose (2^22) is not the Close synonym and falls to Case Else, as do combined
        ''' flags such as Open Or High.
        ''' </summary>
        Public Function GetDataArray(ByVal nField As enuField) As Single()
            Select Case nField
                Case enuField.enuFieldOpen
                    Return afOpen
                Case enuField.enuFieldHigh
                    Return afHigh
                Case enuField.enuFieldLow
                    Return afLow
                Case enuField.enuFieldLast
                    Return afClose
                Case enuField.enuFieldVolume
                    Return afVolume
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Case Else and never-stored fields give DateTime.MinValue, so in GetData such a field
        ''' always looks older than the timeout.
        ''' </summary>
        Public Function GetDataArrayLastUpdated(ByVal nField As enuField) As DateTime
            Select Case nField
                Case enuField.enuFieldOpen
                    Return dOpenUpdated
                Case enuField.enuFieldHigh
                    Return dHighUpdated
                Case enuField.enuFieldLow
                    Return dLowUpdated
                Case enuField.enuFieldLast
                    Return dCloseUpdated
                Case enuField.enuFieldVolume
                    Return dVolumeUpdated
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Compared in GetData with the reloaded provider's LastUpdated to decide whether a stale
        ''' array can still be reused.
        ''' </summary>
        Public Function GetDataArrayDPLastUpdated(ByVal nField As enuField) As DateTime
            Select Case nField
                Case enuField.enuFieldOpen
                    Return dOpenDPUpdated
                Case enuField.enuFieldHigh
                    Return dHighDPUpdated
                Case enuField.enuFieldLow
                    Return dLowDPUpdated
                Case enuField.enuFieldLast
                    Return dCloseDPUpdated
                Case enuField.enuFieldVolume
                    Return dVolumeDPUpdated
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Stores the array reference, so caller and cache share one array. Fields outside the five
        ''' stored ones are ignored.
        ''' </summary>
        Public Sub SetDataArray(ByVal nField As enuField, ByRef afData() As Single, ByVal dDPUpdated As DateTime)
            Select Case nField
                Case enuField.enuFieldOpen
                    afOpen = afData
                    dOpenUpdated = DateTime.Now
                    dOpenDPUpdated = dDPUpdated
                Case enuField.enuFieldHigh
                    afHigh = afData
                    dHighUpdated = DateTime.Now
                    dHighDPUpdated = dDPUpdated
                Case enuField.enuFieldLow
                    afLow = afData
                    dLowUpdated = DateTime.Now
                    dLowDPUpdated = dDPUpdated
                Case enuField.enuFieldLast
                    afClose = afData
                    dCloseUpdated = DateTime.Now
                    dCloseDPUpdated = dDPUpdated
                Case enuField.enuFieldVolume
                    afVolume = afData
                    dVolumeUpdated = DateTime.Now
                    dVolumeDPUpdated = dDPUpdated
            End Select
        End Sub
    End Class

    ''' <summary>
    ''' Arguments are days, hours, minutes, seconds: two minutes.
    ''' </summary>
    Private DATA_CACHE_TIMEOUT As New TimeSpan(0, 0, 2, 0)
    ''' <summary>
    ''' SyncLock on this list guards every nested level, including the DataArrays stores.
    ''' </summary>
    Private mcolDataArrays As New SortedList(Of String, SortedList(Of String, DataArraysPC))

    Function GetData(ByVal oDP As DravoNo.CNSDPBase, _
                      ByVal sSymbol As String, _
                      ByVal sCountry As String, _
                      ByVal sExchange As String, _
                      ByVal nSymbolType As DravoNo.enuSymbolType, _
                      ByVal nField As enuField) As Single()

        Dim sNativeException As String = String.Empty

        Try
            Dim oDPTemp As DravoNo.COTDPBase = Nothing
            Dim afData() As Single
            Dim colSymbol As SortedList(Of String, DataArraysPC) = Nothing
            Dim oDA As DataArrays = Nothing
            Dim oDPC As DataArraysPC = Nothing
            Dim bRefresh As Boolean = False

            With oDP
                ' A reference with no bars gets an empty array and nothing is cached.
                If .NumRec = 0 Then
                    ReDim afData(-1)
                    GetData = afData
                    Exit Function
                End If

                Dim sSymbolKey As String = .Symbol & "-" & .Country & "-" & .Exchange & "-" & CStr(.SymbolType)
                Dim sPeriod As String = sSymbol & "-" & sCountry & "-" & sExchange & "-" & CStr(nSymbolType) & "-" & CStr(.Periodicity) & "-" & CStr(.Compression)
                ' Two references with the same first and last bar dates share entries, even if the
                ' bars between them differ.
                Dim sDP_Key As String = CStr(.Date(0).Ticks) & "-" & CStr(.Date(.NumRec - 1).Ticks)
                SyncLock mcolDataArrays
                    If mcolDataArrays.TryGetValue(sSymbolKey, colSymbol) Then
                        If colSymbol.TryGetValue(sPeriod, oDPC) Then
                            ' A period holding more than two date ranges is cleared and restarted
                            ' with this range, so it grows to at most three before resetting.
                            If oDPC.Data.Count > 2 Then
                                oDPC.Data.Clear()
                                oDA = New DataArrays
                                oDPC.Data.Add(sDP_Key, oDA)
                            Else
                                If oDPC.Data.TryGetValue(sDP_Key, oDA) Then
                                    ' A stale entry sets bRefresh. A fresh one is returned only if
                                    ' its array exists and matches NumRec in length; otherwise the
                                    ' code falls through to a full load with bRefresh still False.
                                    If (Date.Now - oDA.GetDataArrayLastUpdated(nField)) > DATA_CACHE_TIMEOUT Then
                                        'Refresh data from DP
                                        bRefresh = True
                                    Else
                                        'Cached data is recent enough so just use what is there
                                        afData = oDA.GetDataArray(nField)
                                        If Not afData Is Nothing AndAlso afData.Length = .NumRec Then
                                            Return afData
                                        End If
                                    End If
                                Else
                                    oDA = New DataArrays()
                                    oDPC.Data.Add(sDP_Key, oDA)
                                End If
                            End If
                        Else
                            oDPC = New DataArraysPC()
                            oDA = New DataArrays()
                            oDPC.Data.Add(sDP_Key, oDA)
                            colSymbol.Add(sPeriod, oDPC)
                        End If
                    Else
                        colSymbol = New SortedList(Of String, DataArraysPC)()
                        oDPC = New DataArraysPC()
                        oDA = New DataArrays()
                        oDPC.Data.Add(sDP_Key, oDA)
                        colSymbol.Add(sPeriod, oDPC)
                        mcolDataArrays.Add(sSymbolKey, colSymbol)
                    End If
                End SyncLock

                ' The load runs outside the lock; the lookups, inserts and the store below take it.
                oDPTemp = .GetDPExEx(sSymbol, sCountry, sExchange, nSymbolType, .Periodicity, .Compression, True)

                ' A load that returns Nothing or has no bars stores a zero-filled array of NumRec
                ' length.
                If Not oDPTemp Is Nothing AndAlso oDPTemp.NumRec <> 0 Then

                    ' The stored time is not restamped on this path, so later calls keep checking
                    ' the provider until its LastUpdated changes.
                    If bRefresh AndAlso oDPTemp.LastUpdated = oDA.GetDataArrayDPLastUpdated(nField) Then
                        'Reload data from data array
                        afData = oDA.GetDataArray(nField)
                        If Not afData Is Nothing AndAlso afData.Length = .NumRec Then
                            Return afData
                        End If
                    End If

                    'Refresh from DP
                    Select Case nField
                        Case enuField.enuFieldOpen
                            afData = oDPTemp.ArrOpen
                        Case enuField.enuFieldHigh
                            afData = oDPTemp.ArrHigh
                        Case enuField.enuFieldLow
                            afData = oDPTemp.ArrLow()
                        Case enuField.enuFieldLast
                            afData = oDPTemp.ArrClose()
                        Case enuField.enuFieldVolume
                            afData = oDPTemp.ArrVolume
                        Case Else
                            ' Fields that are not stored become zeros of the reference length,
                            ' still passed through alignment.
                            ReDim afData(.NumRec - 1)
                    End Select

                    afData = AlignFloatData(oDP, oDPTemp, afData)
                Else
                    ReDim afData(.NumRec - 1)
                End If

                SyncLock mcolDataArrays
                    ' Two callers may load the same entry at once; the later store replaces the
                    ' earlier.
                    oDA.SetDataArray(nField, afData, If(oDPTemp Is Nothing, #1/1/1900#, oDPTemp.LastUpdated))
                End SyncLock
            End With

            ' When a filtered exception is caught and logged, the function ends without a return
            ' and yields Nothing.
            Return afData
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeException)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeException, False)
        End Try

    End Function

    ''' <summary>
    ''' Builds one value per reference bar. The index into afData is the same index when dates match
    ''' there. When base periodicity and compression match, it comes from a binary search of the
    ''' loaded dates. Otherwise it comes from ConvertRecord. An out-of-range index copies the
    ''' previous slot, so leading gaps stay 0.
    ''' </summary>
    Private Function AlignFloatData(ByVal oDPMainSymbol As DravoNo.CNSDPBase, _
                                         ByVal oDPSymbol As DravoNo.CNSDPBase, _
                                         ByVal afData() As Single) As Single()

        Dim afStratData(oDPMainSymbol.NumRec - 1) As Single
        Dim adStratDate() As Date = Nothing
        Dim i As Integer
        Dim nIndex As Integer

        Dim oDPMain As DravoNo.COTDPBase
        Dim oDP As DravoNo.COTDPBase
        Dim bDatesAligned As Boolean

        'Present all data in terms of the SMC
        oDPMain = oDPMainSymbol
        oDP = oDPSymbol

        bDatesAligned = (oDPMainSymbol.Period.BasePeriodicity = oDPSymbol.Period.BasePeriodicity AndAlso oDPMainSymbol.Period.BaseCompression = oDPSymbol.Period.BaseCompression)

        ' An empty load gives all zeros.
        If oDP.NumRec = 0 Then
            Return afStratData
        End If

        If bDatesAligned Then
            adStratDate = oDPSymbol.ArrDate
        End If

        'Initialize date index
        For i = 0 To oDPMainSymbol.NumRec - 1

            'Get date index
            If (i < oDPSymbol.NumRec AndAlso oDPMainSymbol.Date(i) = oDPSymbol.Date(i)) Then
                nIndex = i
            ElseIf (bDatesAligned) Then
                'Optimize for daily data
                nIndex = Array.BinarySearch(adStratDate, 0, adStratDate.Length, oDPMainSymbol.Date(i))
                If nIndex < 0 Then
                    ' &HFFFFFFFF is Integer -1, so Xor gives the insertion point; minus 1 picks
                    ' the last loaded bar before the date. With dates [d1, d3, d5], seeking d4
                    ' returns -3, -3 Xor -1 is 2, and the index is 1 (d3). A date before d1 ends
                    ' at -1 and fills forward.
                    nIndex = (nIndex xor &HFFFFFFFF) - 1
                End If
            Else
                nIndex = CStrategyBlockUtils.ConvertRecord(oDPMain, oDP, i, True, False)
            End If

            ' Also catches indices past afData when the chosen array is shorter than the loaded
            ' date list.
            If nIndex >= 0 AndAlso nIndex < afData.Length Then
                afStratData(i) = afData(nIndex)
            Else
                'Fill forward
                If i > 0 Then afStratData(i) = afStratData(i - 1)
            End If

        Next

        Return afStratData
    End Function

End Class

''' <summary>
''' Remaps serialized types whose assembly name starts with VT, matched ignoring case, onto the
''' executing assembly; other assemblies pass through unchanged.
''' </summary>
Friend NotInheritable Class CDeserializationBinder : Inherits System.Runtime.Serialization.SerializationBinder
    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        Dim sAssemblyName As String
        Dim returntype As Type = Nothing
        sAssemblyName = _
            System.Reflection.Assembly.GetExecutingAssembly().FullName

        If Not assemblyName.ToUpper().StartsWith("VTUtility100".ToUpper()) Then
            If assemblyName.ToUpper().StartsWith("VT".ToUpper()) Then
                assemblyName = sAssemblyName
                ' Keeps the type name from its first dot, so VTOld.A.CFoo becomes
                ' VTUtility100.A.CFoo. A name with no dot makes IndexOf return -1, and Substring
                ' then throws.
                typeName = typeName.Substring(typeName.IndexOf("."))
                typeName = "VTUtility100" & typeName
            End If
        ElseIf assemblyName.ToUpper().StartsWith("VTUtility100".ToUpper()) Then
            ' Replaces the stored full assembly name, including its version, with the executing
            ' assembly's.
            assemblyName = sAssemblyName
        End If

        ' Type.GetType returns Nothing when the assembly-qualified name cannot be resolved.
        returntype = Type.GetType(String.Format("{0}, {1}", typeName, assemblyName))
        Return returntype
    End Function
End Class
