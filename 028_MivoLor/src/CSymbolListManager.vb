Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' What the symbol lists share: the lists database (DAOSystemLists: [Lists], one row per list
''' with its TotalCount, and [ScanSortValues], each list's sort value per symbol), each list's
''' membership column in the symbol database ([Symbols].[LIST_n]) and the values of a field of
''' the symbol database, from which percentile rules take their limits.
''' </summary>
<ComClass(COS_SymbolListMgrClassId, COS_SymbolListMgrInterfaceId, COS_SymbolListMgrEventID)>
Public Class CSymbolListManager

    Private moSystemLists As dao.Database

    Public Sub New()
    End Sub

    ''' <summary>Opens the lists database, creating it with its two tables when it does not exist yet.</summary>
    Public Sub New(ByVal sListsDatabase As String)
        Dim oEngine As New dao.DBEngineClass
        If IO.File.Exists(sListsDatabase) Then
            moSystemLists = oEngine.OpenDatabase(sListsDatabase)
        Else
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sListsDatabase))
            moSystemLists = oEngine.CreateDatabase(sListsDatabase, "")
            moSystemLists.Execute("CREATE TABLE [Lists] ([ListID] INTEGER PRIMARY KEY, [ListName] TEXT, [TotalCount] INTEGER)")
            moSystemLists.Execute("CREATE TABLE [ScanSortValues] ([ListId] INTEGER, [Symbol] TEXT, [Value] DOUBLE)")
        End If
    End Sub

    Public ReadOnly Property DAOSystemLists() As dao.Database
        Get
            Return moSystemLists
        End Get
    End Property

    ''' <summary>
    ''' Clears the list's membership column in the program's symbol database; with bCreate the
    ''' column is added first when the table lacks it.
    ''' </summary>
    Public Sub ResetListDBField(ByVal oList As CSymbolList, ByVal bCreate As Boolean)
        Dim oDB As CClientDatabase = goDBCD.GetSymbolsDatabase(GlobalCountry(), enuSymbolType.enuSecurity)
        Dim sField As String = "[" & oList.ListShortName & "]"
        If bCreate Then
            Try
                oDB.ExecuteScalar("SELECT " & sField & " FROM [Symbols] WHERE 1=0")
            Catch ex As Exception
                oDB.Execute("ALTER TABLE [Symbols] ADD COLUMN " & sField & " INTEGER")
            End Try
        End If
        oDB.Execute("UPDATE [Symbols] SET " & sField & " = 0")
    End Sub

    ''' <summary>The values that the symbols of the program's symbol database have in the field, from the lowest up.</summary>
    Public Sub GetFieldDataPoints(ByRef adValues() As Double, ByVal sField As String)
        Dim oDB As CClientDatabase = goDBCD.GetSymbolsDatabase(GlobalCountry(), enuSymbolType.enuSecurity)
        Dim colValues As New List(Of Double)
        Dim oRS As dao.Recordset = oDB.OpenRecordset("SELECT [" & sField & "] FROM [Symbols] WHERE [" & sField & "] IS NOT NULL ORDER BY [" & sField & "]")
        While Not oRS.EOF
            colValues.Add(Convert.ToDouble(oRS.Fields(0).Value))
            oRS.MoveNext()
        End While
        oRS.Close()
        adValues = colValues.ToArray
    End Sub

    ''' <summary>The value at the percentile (0 to 100) of the data points: the nearest point; 0 without points.</summary>
    Public Function GetDataPointValue(ByVal adValues() As Double, ByVal sPercent As String) As Double
        If adValues Is Nothing OrElse adValues.Length = 0 Then Return 0
        Dim dPercent As Double = Math.Max(0, Math.Min(100, Convert.ToDouble(sPercent, Globalization.CultureInfo.InvariantCulture)))
        Return adValues(CInt(Math.Round(dPercent / 100 * (adValues.Length - 1))))
    End Function

End Class
