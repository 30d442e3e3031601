Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' What the symbol lists share: the tables of the lists in the program's symbol database
''' (DAOSystemLists: [Lists], one row per list with its TotalCount, and [ScanSortValues], each
''' list's sort value per symbol, beside [Symbols], whose queries join them), each list's
''' membership column in [Symbols] ([LIST_n]) and the values of a field of [Symbols], from
''' which percentile rules take their limits.
''' </summary>
<ComClass(COS_SymbolListMgrClassId, COS_SymbolListMgrInterfaceId, COS_SymbolListMgrEventID)>
Public Class CSymbolListManager

    Private moSystemLists As dao.Database

    ''' <summary>
    ''' The program's symbol database, opened the first time it is asked for; the two tables of
    ''' the lists are made there when it does not have them yet.
    ''' </summary>
    Public ReadOnly Property DAOSystemLists() As dao.Database
        Get
            If moSystemLists Is Nothing Then
                Dim oDB As dao.Database = New dao.DBEngineClass().OpenDatabase(goDBCD.GetSymbolsDatabaseName(GlobalCountry(), enuSymbolType.enuSecurity))
                CreateTable(oDB, "Lists", "[ListID] INTEGER PRIMARY KEY, [ListName] TEXT, [TotalCount] INTEGER")
                CreateTable(oDB, "ScanSortValues", "[ListId] INTEGER, [Symbol] TEXT, [Value] DOUBLE")
                moSystemLists = oDB
            End If
            Return moSystemLists
        End Get
    End Property

    Private Shared Sub CreateTable(ByVal oDB As dao.Database, ByVal sTable As String, ByVal sColumns As String)
        Try
            oDB.OpenRecordset("SELECT * FROM [" & sTable & "] WHERE 1=0").Close()
        Catch ex As Exception
            oDB.Execute("CREATE TABLE [" & sTable & "] (" & sColumns & ")")
        End Try
    End Sub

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
