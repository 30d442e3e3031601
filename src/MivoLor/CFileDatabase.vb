Option Strict On
Option Explicit On

Imports System.IO
Imports DravoNo

''' <summary>
''' One of the library's data folders: the installed data (goDBCD) or the downloaded updates
''' (goDBUpdates). It holds the symbol databases of each country and symbol type
''' (ROOT\Symbols\COUNTRY_TYPE.otd) and a history file and a chain file per symbol
''' (ROOT\History\COUNTRY\TYPE\SYMBOL.hst and .inf), and the file requests: the symbols whose
''' history has to be downloaded whole (ROOT\FileRequests.txt).
''' </summary>
Public Class CFileDatabase

    Private ReadOnly msRoot As String
    Private ReadOnly mcolDatabases As New Dictionary(Of String, CClientDatabase)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal sRoot As String)
        msRoot = sRoot
    End Sub

    Public ReadOnly Property Root() As String
        Get
            Return msRoot
        End Get
    End Property

    ''' <summary>
    ''' A symbol or list name made into a file name: the characters that a file name cannot hold
    ''' become "_".
    ''' </summary>
    Public Shared Function SymbolToFile(ByVal sSymbol As String) As String
        Dim sb As New System.Text.StringBuilder(sSymbol)
        For Each ch As Char In "\/:*?""<>|".ToCharArray
            sb.Replace(ch, "_"c)
        Next
        Return sb.ToString
    End Function

#Region "Symbol databases"
    Public Function GetSymbolsDatabaseName(ByVal sCountry As String, ByVal nType As enuSymbolType) As String
        Return msRoot & "\Symbols\" & sCountry & "_" & CInt(nType).ToString & ".otd"
    End Function

    ''' <summary>The symbol database of the country and type, opened once; Nothing when it is not installed.</summary>
    Public Function GetSymbolsDatabase(ByVal sCountry As String, ByVal nType As enuSymbolType) As CClientDatabase
        Dim sName As String = GetSymbolsDatabaseName(sCountry, nType)
        Dim oDB As CClientDatabase = Nothing
        SyncLock mcolDatabases
            If mcolDatabases.TryGetValue(sName, oDB) Then Return oDB
            If Not File.Exists(sName) Then Return Nothing
            oDB = New CClientDatabase(sName)
            mcolDatabases.Add(sName, oDB)
        End SyncLock
        Return oDB
    End Function

    ''' <summary>Closes the open symbol databases; the next GetSymbolsDatabase opens them again.</summary>
    Public Sub CloseDatabases()
        SyncLock mcolDatabases
            For Each oDB As CClientDatabase In mcolDatabases.Values
                oDB.Close()
            Next
            mcolDatabases.Clear()
        End SyncLock
    End Sub

    ''' <summary>The number of symbols of the type (in the program's country) that sWhere selects; with bActive only the active ones.</summary>
    Public Function GetNumSymbolSQL(ByVal nType As enuSymbolType, ByVal sWhere As String, ByVal bActive As Boolean, ByRef nNumSymbols As Integer) As Boolean
        Dim oDB As CClientDatabase = GetSymbolsDatabase(GlobalCountry(), nType)
        nNumSymbols = 0
        If oDB Is Nothing Then Return False
        nNumSymbols = CInt(oDB.ExecuteScalar("SELECT Count(*) FROM [Symbols]" & WhereClause(sWhere, bActive)))
        Return True
    End Function

    ''' <summary>The symbols of the country and type that sWhere selects, by symbol; with bActive only the active ones.</summary>
    Public Function GetSymbolListSQL(ByVal sCountry As String, ByVal nType As enuSymbolType, ByVal sWhere As String, ByVal bActive As Boolean,
                                     ByRef atSymbols() As TypeSymbol, ByRef nNumSymbols As Integer) As Boolean
        Return GetSymbolListFullSQL(sCountry, nType, "SELECT [Symbol], [Name], [Country], [Exchange], [Type] FROM [Symbols]" &
                                    WhereClause(sWhere, bActive) & " ORDER BY [Symbol]", atSymbols, nNumSymbols)
    End Function

    ''' <summary>
    ''' The symbols that a whole SELECT gives, in its order: Symbol, Name, Country, Exchange and
    ''' Type, and where the SELECT has them the sector (MGSECT), group (MG_IG2) and sub-group
    ''' (GroupName).
    ''' </summary>
    Public Function GetSymbolListFullSQL(ByVal sCountry As String, ByVal nType As enuSymbolType, ByVal sSQL As String,
                                         ByRef atSymbols() As TypeSymbol, ByRef nNumSymbols As Integer) As Boolean
        Dim oDB As CClientDatabase = GetSymbolsDatabase(sCountry, nType)
        Dim colSymbols As New List(Of TypeSymbol)
        If oDB IsNot Nothing Then
            Dim oRS As dao.Recordset = oDB.OpenRecordset(sSQL)
            Dim colNames As New List(Of String)
            For Each oField As dao.Field In oRS.Fields
                colNames.Add(oField.Name.ToUpperInvariant)
            Next
            While Not oRS.EOF
                Dim tSymbol As New TypeSymbol(FieldText(oRS, colNames, "SYMBOL"), FieldText(oRS, colNames, "COUNTRY"), FieldText(oRS, colNames, "EXCHANGE"), nType)
                If colNames.Contains("TYPE") AndAlso Not IsDBNull(oRS.Fields("Type").Value) Then tSymbol.nType = CType(CInt(oRS.Fields("Type").Value), enuSymbolType)
                tSymbol.sName = FieldText(oRS, colNames, "NAME")
                tSymbol.sSector = FieldText(oRS, colNames, "MGSECT")
                tSymbol.sGroup = FieldText(oRS, colNames, "MG_IG2")
                tSymbol.sSubGroup = FieldText(oRS, colNames, "GROUPNAME")
                colSymbols.Add(tSymbol)
                oRS.MoveNext()
            End While
            oRS.Close()
        End If
        atSymbols = colSymbols.ToArray
        nNumSymbols = colSymbols.Count
        Return nNumSymbols > 0
    End Function

    Private Shared Function FieldText(ByVal oRS As dao.Recordset, ByVal colNames As List(Of String), ByVal sName As String) As String
        If Not colNames.Contains(sName) Then Return ""
        Dim oValue As Object = oRS.Fields(colNames.IndexOf(sName)).Value
        Return If(IsDBNull(oValue) OrElse oValue Is Nothing, "", oValue.ToString)
    End Function

    Private Shared Function WhereClause(ByVal sWhere As String, ByVal bActive As Boolean) As String
        Dim sClause As String = If(sWhere Is Nothing OrElse sWhere.Length = 0, "", "(" & sWhere & ")")
        If bActive Then sClause &= If(sClause.Length > 0, " AND ", "") & "([Status]='A' OR [Status] IS NULL)"
        Return If(sClause.Length > 0, " WHERE " & sClause, "")
    End Function
#End Region

#Region "History"
    Public Function GetHistoryPath(ByVal tSymbol As TypeSymbol) As String
        Return msRoot & "\History\" & tSymbol.sCountry & "\" & CInt(tSymbol.nType).ToString
    End Function

    Public Function GetHistoryFileName(ByVal tSymbol As TypeSymbol) As String
        Return GetHistoryPath(tSymbol) & "\" & SymbolToFile(tSymbol.sSymbol) & ".hst"
    End Function

    ''' <summary>The file of the symbol's option chain (COptionable.Load and Save).</summary>
    Public Function GetInfoFileName(ByVal tSymbol As TypeSymbol) As String
        Return GetHistoryPath(tSymbol) & "\" & SymbolToFile(tSymbol.sSymbol) & ".inf"
    End Function

    Public Function HistoryExists(ByVal tSymbol As TypeSymbol) As Boolean
        Return File.Exists(GetHistoryFileName(tSymbol))
    End Function

    ''' <summary>The symbol's bars in this folder up to dEndDate (the last nMaxBars), by date; False when there is none.</summary>
    Public Function LoadHistory(ByVal tSymbol As TypeSymbol, ByVal dEndDate As Date, ByVal nMaxBars As Integer, ByRef atBars() As TypeBar, ByRef nNumBars As Integer) As Boolean
        Dim colBars As New List(Of TypeBar)
        For Each tBar As TypeBar In ReadHistory(tSymbol)
            If tBar.dDate <= dEndDate Then colBars.Add(tBar)
        Next
        If colBars.Count > nMaxBars Then colBars.RemoveRange(0, colBars.Count - nMaxBars)
        atBars = colBars.ToArray
        nNumBars = colBars.Count
        Return nNumBars > 0
    End Function

    ''' <summary>
    ''' Writes the bars over the symbol's history: a bar replaces the one of its date, the others
    ''' are added. With bRequirePrice a bar without a price is left out.
    ''' </summary>
    Public Sub UpdateHistory(ByVal tSymbol As TypeSymbol, ByVal atBars() As TypeBar, ByVal nNumBars As Integer, ByVal bRequirePrice As Boolean)
        Dim colBars As New SortedList(Of Date, TypeBar)
        MergeBars(colBars, ReadHistory(tSymbol))
        MergeBars(colBars, FilterBars(atBars, nNumBars, bRequirePrice))
        WriteHistory(tSymbol, colBars.Values)
    End Sub

    ''' <summary>The whole history file of the symbol, in the order it is stored (by date); empty when there is none.</summary>
    Friend Function ReadHistory(ByVal tSymbol As TypeSymbol) As List(Of TypeBar)
        Dim colBars As New List(Of TypeBar)
        Dim sFile As String = GetHistoryFileName(tSymbol)
        If Not File.Exists(sFile) Then Return colBars
        Dim nPriceType As enuPriceType = PriceTypeOf(tSymbol.nType)
        Using oBin As New BinaryReader(File.OpenRead(sFile))
            If oBin.BaseStream.Length Mod TypeBar.Size(nPriceType) <> 0 Then Throw New InvalidDataException("History file " & sFile & " does not hold whole records.")
            While oBin.BaseStream.Position < oBin.BaseStream.Length
                Dim tBar As New TypeBar
                tBar.FromBinary(oBin, nPriceType)
                colBars.Add(tBar)
            End While
        End Using
        colBars.Sort()
        Return colBars
    End Function

    ''' <summary>Writes the symbol's history file anew, by date.</summary>
    Friend Sub WriteHistory(ByVal tSymbol As TypeSymbol, ByVal colBars As IEnumerable(Of TypeBar))
        Dim colSorted As New List(Of TypeBar)(colBars)
        Dim nPriceType As enuPriceType = PriceTypeOf(tSymbol.nType)
        colSorted.Sort()
        Directory.CreateDirectory(GetHistoryPath(tSymbol))
        Using oBin As New BinaryWriter(File.Create(GetHistoryFileName(tSymbol)))
            For Each tBar As TypeBar In colSorted
                tBar.ToBinary(oBin, nPriceType)
            Next
        End Using
    End Sub

    Public Sub DeleteHistory(ByVal tSymbol As TypeSymbol)
        If HistoryExists(tSymbol) Then File.Delete(GetHistoryFileName(tSymbol))
    End Sub

    ''' <summary>
    ''' A history file that could not be read: the error is logged, the file deleted and the
    ''' symbol's whole history requested again (AddFileRequest).
    ''' </summary>
    Public Sub HandleDecodingException(ByVal sProcedure As String, ByVal ex As Exception, ByVal sCountry As String, ByVal nType As enuSymbolType,
                                       ByVal sFileName As String, ByVal nFileType As enuFileType)
        modOTError.Log("{0}: {1} file {2} could not be read and is downloaded again: {3}", sProcedure, nFileType.ToString, sFileName, ex.Message)
        If File.Exists(sFileName) Then File.Delete(sFileName)
        AddFileRequest(New TypeSymbol(Path.GetFileNameWithoutExtension(sFileName), sCountry, "", nType))
    End Sub
#End Region

#Region "File requests"
    Private ReadOnly Property FileRequestsName() As String
        Get
            Return msRoot & "\FileRequests.txt"
        End Get
    End Property

    ''' <summary>The symbols whose whole history is to be downloaded (country, exchange, type and symbol).</summary>
    Public Function FileRequests() As List(Of TypeSymbol)
        Dim colRequests As New List(Of TypeSymbol)
        If Not File.Exists(FileRequestsName) Then Return colRequests
        For Each sLine As String In File.ReadAllLines(FileRequestsName)
            Dim asParts() As String = sLine.Split(ControlChars.Tab)
            If asParts.Length = 4 Then colRequests.Add(New TypeSymbol(asParts(3), asParts(0), asParts(1), CType(CInt(asParts(2)), enuSymbolType)))
        Next
        Return colRequests
    End Function

    Public Sub AddFileRequest(ByVal tSymbol As TypeSymbol)
        DeleteFileRequest(tSymbol)
        Directory.CreateDirectory(msRoot)
        File.AppendAllText(FileRequestsName, RequestLine(tSymbol) & vbCrLf)
    End Sub

    ''' <summary>The symbol's history has been downloaded: its request goes (whatever exchange it names).</summary>
    Public Sub DeleteFileRequest(ByVal tSymbol As TypeSymbol)
        If Not File.Exists(FileRequestsName) Then Exit Sub
        Dim colLines As New List(Of String)(File.ReadAllLines(FileRequestsName))
        If colLines.RemoveAll(Function(s) RequestKey(s) = RequestKey(RequestLine(tSymbol))) > 0 Then File.WriteAllLines(FileRequestsName, colLines.ToArray)
    End Sub

    Private Shared Function RequestLine(ByVal tSymbol As TypeSymbol) As String
        Return tSymbol.sCountry & ControlChars.Tab & tSymbol.sExchange & ControlChars.Tab & CInt(tSymbol.nType).ToString & ControlChars.Tab & tSymbol.sSymbol
    End Function

    ''' <summary>Country, type and symbol of a request line.</summary>
    Private Shared Function RequestKey(ByVal sLine As String) As String
        Dim asParts() As String = sLine.Split(ControlChars.Tab)
        If asParts.Length <> 4 Then Return sLine
        Return (asParts(0) & ControlChars.Tab & asParts(2) & ControlChars.Tab & asParts(3)).ToUpperInvariant
    End Function
#End Region

End Class

''' <summary>The kinds of a symbol's files in a data folder.</summary>
Public Enum enuFileType
    enuHistory
End Enum
