Imports System.Runtime.InteropServices
Imports DravoNo

''' <summary>
''' Registered under the CSymbolMgr pair from modGUIDs.
''' </summary>
<ComClass(CSymbolMgrClassID, CSymbolMgrInterfaceID)> _
Public Class CSymbolMgr

    ''' <summary>
    ''' Maps "recordset name;symbol type" to a field string. Entries are cleared only by
    ''' ResetFields.
    ''' </summary>
    Private mcolFields As SortedList(Of String, String)

    Private mcolSymbols As List(Of CSymbol)


    ''' <summary>
    ''' Count, SymbolStackTrace, DumpAllSymbols and the focus methods use mcolSymbols without a
    ''' Nothing check, so it must stay assigned.
    ''' </summary>
    Public Sub New()
        'the collection of CSymbol references
        mcolSymbols = New List(Of CSymbol)
        'String for caching concatenated recordset fields
        mcolFields = New SortedList(Of String, String)
    End Sub


    ''' -----------------------------------------------------------------------------
    ''' -----------------------------------------------------------------------------
    Public Sub ResetFields()

        Dim sContext As String = String.Empty

        Try
            mcolFields.Clear()

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sContext)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sContext, False)
        End Try

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Add the passed symbol to the collection of CSymbol references for the cross workspace events.
    ''' </summary>
    ''' <param name="oSymbol">
    ''' Instance of the CSymbol class.
    ''' </param>
    ''' <remarks>Versions are needed for cross-workspace event processing.</remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub AddSymbolObjectReference(ByVal oSymbol As CSymbol)

        Dim sContext As String = String.Empty

        Try
            If mcolSymbols Is Nothing Then
                'no list to add to
                Exit Sub
            End If

            ' Contains uses CSymbol's Equals. Keeping entries unique means one List.Remove later
            ' is enough to drop an entry.
            If mcolSymbols.Contains(oSymbol) Then
                'already handled
                Exit Sub
            End If

            'add the symbol to the list
            mcolSymbols.Add(oSymbol)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sContext)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sContext, False)
        End Try

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Remove all CSymbol references for a Symbol.
    ''' </summary>
    ''' <param name="sSymbol"></param>
    ''' <param name="sCountry">The country to which this symbol reference belongs.</param>
    ''' <param name="sExchange">The exchange to which this symbol reference belongs.</param>
    ''' <param name="nSymbolType">The SymbolType to which this symbol reference belongs.</param>
    ''' <remarks>Versions are needed for cross-workspace event processing.</remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub RemoveAllSymbolObjectReferences(ByVal sSymbol As String, ByVal sCountry As String, _
            ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)

        Dim sContext As String = String.Empty

        Try
            Dim oSymbol As CSymbol

            If mcolSymbols Is Nothing Then
                'no list to add to
                Exit Sub
            End If

            ' Copy the matching CSymbol items to a temporary list, then remove those from the master list
            Dim oColsToRemove As New List(Of CSymbol)

            For Each oSymbol In mcolSymbols

                'First check whether an appropriate symbol object is out there
                If (oSymbol.Symbol = sSymbol) _
                        And (oSymbol.Country = sCountry) _
                        And (oSymbol.Exchange = sExchange) _
                        And (oSymbol.SymType = nSymbolType) Then
                    oColsToRemove.Add(oSymbol)
                End If
            Next

            For Each oSymbol In oColsToRemove
                ' Matches already equal sSymbol, so this warning fires for every match whenever
                ' sSymbol is non-empty.
                If oSymbol.Symbol <> String.Empty Then
                    Log("CSymbolsMgr.RemoveAllSymbolObjectReferences: Symbol {0} still open.", sSymbol)
                End If
                ' Dispose runs before removal. List.Remove returns False without throwing if the
                ' item is already gone.
                oSymbol.Dispose()
                RemoveSymbolObjectReference(oSymbol)

            Next

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sContext)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sContext, False)
        End Try

    End Sub


    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Remove the CSymbol reference.
    ''' </summary>
    ''' <param name="oSymbol">
    ''' CSymbol class instance.
    ''' </param>
    ''' <remarks>Versions are needed for cross-workspace event processing.</remarks>
    ''' -----------------------------------------------------------------------------
    Public Sub RemoveSymbolObjectReference(ByVal oSymbol As CSymbol)

        Dim sContext As String = String.Empty

        Try
            If mcolSymbols Is Nothing Then
                'no list to add to
                Exit Sub
            End If

            mcolSymbols.Remove(oSymbol)

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sContext)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sContext, False)
        End Try

    End Sub

    ''' <summary>
    ''' Loops over a copy so ReleaseFocusList may change mcolSymbols without breaking the
    ''' enumeration. The first exception stops the loop, and later symbols are skipped.
    ''' </summary>
    Public Sub SymbolsReleaseFocusList()
        Dim sCntxt As String = String.Empty

        Dim oSymbol As CSymbol

        Try
            For Each oSymbol In (New List(Of CSymbol)(mcolSymbols))
                oSymbol.ReleaseFocusList()
            Next

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCntxt)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCntxt, False)
        End Try
    End Sub



    ''' <summary>
    ''' Same copy-and-loop rule as SymbolsReleaseFocusList, with the same stop on the first
    ''' exception.
    ''' </summary>
    Public Sub SymbolsAcquireFocusList()
        Dim sCntxt As String = String.Empty

        Dim oSymbol As CSymbol

        Try
            For Each oSymbol In (New List(Of CSymbol)(mcolSymbols))
                oSymbol.AcquireFocusList()
            Next

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCntxt)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCntxt, False)
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 if a filtered exception is caught.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Dim sCntxt As String = String.Empty
            Try
                Count = mcolSymbols.Count()

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sCntxt)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sCntxt, False)
            End Try
        End Get
    End Property

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Name:       SymbolStackTrace()
    ''' Purpose:    Provide a String List of each Symbol and its Stack Trace.
    ''' 
    ''' Parameters: n/a
    ''' Returns:    Stack Trace List
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Function SymbolStackTrace() As String

        Dim sContext As String = String.Empty

        Try
            Dim sReturn As String
            Dim oSymbol As CSymbol
            Dim i As Integer

            sReturn = ""

            For i = 0 To mcolSymbols.Count - 1
                oSymbol = mcolSymbols(i)

                sReturn &= "--- " & oSymbol.Symbol & " ---------------------------------------" & vbCrLf

                If oSymbol.moStackTrace Is Nothing Then
                    sReturn &= " Stacktrace - Nothing" & vbCrLf & vbCrLf
                Else
                    sReturn &= oSymbol.moStackTrace.ToString & vbCrLf & vbCrLf
                End If
            Next i

            Return sReturn

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sContext)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sContext, False)
        End Try

    End Function

    ''' <summary>
    ''' rs must not be Nothing, because rs.Name is read first. The key joins the name and the enum's
    ''' ToString, so one recordset caches a separate copy for each symbol type.
    ''' </summary>
    Public Function RecordsetFields(ByVal rs As DAO.Recordset, ByVal nSymbolType As enuSymbolType) As String
        Dim sContext As String = String.Empty

        Try
            Dim sKey As String
            Dim sNewField As String

            sKey = rs.Name & ";" & nSymbolType.ToString

            If mcolFields.ContainsKey(sKey) Then
                RecordsetFields = mcolFields(sKey)
            Else
                sNewField = RecordsetSearchString(rs)
                mcolFields.Add(sKey, sNewField)
                RecordsetFields = sNewField
            End If

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sContext)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sContext, False)
        End Try

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Purpose:    Return a String Containing the Field Elements of the Record Set.
    '''             Separated by a vertical line.
    ''' Parameters: (The record set containing the Fields to be listed)
    ''' Returns:    (String containing the record set Fields, each separated
    '''          by a vertical line)
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Private Function RecordsetSearchString(ByVal rs As DAO.Recordset) As String
        Dim sReturn As String
        Dim i As Integer

        If rs IsNot Nothing Then
            'process each field
            For i = 0 To rs.Fields.Count - 1
                sReturn = sReturn & "|" & UCase(rs.Fields(i).Name)
            Next i

            ' terminating separator
            sReturn = sReturn & "|"
        End If

        Return sReturn

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Name:       DumpAllSymbols()
    ''' Purpose:    Dumps all current CSymbol references.
    ''' 
    ''' Parameters: n/a
    ''' Returns:    n/a
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Friend Sub DumpAllSymbols()

        Dim oSymbol As CSymbol
        Dim sMsg As String

        sMsg = String.Empty

        For Each oSymbol In mcolSymbols
            sMsg &= oSymbol.Client & "." & oSymbol.Symbol & "|"
        Next oSymbol

        Log("SymbolsManager usage: {0} symbol objects. {1}", _
            mcolSymbols.Count, sMsg)

    End Sub

End Class
