Imports System.IO
Imports Mono.Data.Sqlite
Imports VTLoadSave100
Imports Xunit

Public Class GeneralTests

    <Fact>
    Public Sub SQLFixupClosesAndReopensTheLiteralAroundQuotesAndPipes()
        ' Each quote and each pipe ends the single-quoted literal, adds the character by its code
        ' with Chr, and reopens the literal.
        Assert.Equal("O' & Chr(39)  & 'Brien' & Chr(124)  & 'X", modGeneral.SQLFixup("O'Brien|X"))
    End Sub

    <Fact>
    Public Sub DateFormatToUSIsMonthDayYearWithA24HourTime()
        ' Month and day come first with two digits each, and the hour runs on a 24-hour clock.
        Assert.Equal("03/05/2024 14:07:09", modGeneral.DateFormatToUS(New Date(2024, 3, 5, 14, 7, 9)))
    End Sub

    <Fact>
    Public Sub AddFieldAddsAColumnWithItsTypeAndDefault()
        ' The table is made through SQLite, then checked and altered through an ADODB connection
        ' on the same file.
        Dim sFile As String = Path.GetTempFileName()
        Using oDb As New SqliteConnection("Data Source=" & sFile)
            oDb.Open()
            Using cmd As New SqliteCommand("CREATE TABLE Symbols (Symbol TEXT)", oDb)
                cmd.ExecuteNonQuery()
            End Using
        End Using

        Dim oConnection As New ADODB.Connection
        oConnection.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & sFile)
        ' The table and column lookups ignore case, as the upper-case table name and the
        ' lower-case field name show.
        Assert.True(modGeneral.TableExists(oConnection, "SYMBOLS"))
        Assert.False(modGeneral.FieldExists(oConnection, "Symbols", "LastUpdate"))

        modGeneral.AddField(oConnection, "Symbols", "LastUpdate", ADODB.DataTypeEnum.adDate, True, False, "3/5/2024", "Last update")

        Assert.True(modGeneral.FieldExists(oConnection, "Symbols", "lastupdate"))
        ' The ADODB connection is closed before the file is opened again through SQLite.
        oConnection.Close()
        ' A date column whose default, given as text, is kept in the US layout for new rows.
        Using oDb As New SqliteConnection("Data Source=" & sFile)
            oDb.Open()
            Using cmd As New SqliteCommand("INSERT INTO Symbols (Symbol) VALUES ('IBM')", oDb)
                cmd.ExecuteNonQuery()
            End Using
            Using cmd As New SqliteCommand("SELECT (SELECT type FROM pragma_table_info('Symbols') WHERE name = 'LastUpdate'), LastUpdate || '' FROM Symbols", oDb)
                Using rs = cmd.ExecuteReader()
                    Assert.True(rs.Read())
                    Assert.Equal("DATETIME", rs.GetString(0))
                    Assert.Equal("03/05/2024 00:00:00", rs.GetString(1))
                End Using
            End Using
        End Using
        File.Delete(sFile)
    End Sub

End Class
