' Stand-in for ADOX (Microsoft ADO Extensions for DDL and Security, COM and Windows-only): the
' catalog of the SQLite database behind an ADODB.Connection stand-in, its tables and columns, and
' adding a column. Only the members that the program calls.
Imports System.Collections.Generic
Imports Mono.Data.Sqlite

Namespace ADOX

    Public Class Catalog
        Private moConnection As ADODB.Connection
        Private moTables As Tables

        Public Property ActiveConnection() As Object
            Get
                Return moConnection
            End Get
            Set(ByVal Value As Object)
                ' A connection string, which ADOX also accepts, makes this DirectCast throw in
                ' this stub; only a Connection object works.
                moConnection = DirectCast(Value, ADODB.Connection)
                moTables = Nothing
            End Set
        End Property

        Public ReadOnly Property Tables() As Tables
            Get
                If moTables Is Nothing Then moTables = New Tables(Me)
                Return moTables
            End Get
        End Property

        Friend Function Sqlite() As SqliteConnection
            Return moConnection.moSqlite
        End Function

        Friend Function ReadNames(ByVal sSql As String, ByVal sParam As String) As List(Of String)
            Dim lst As New List(Of String)
            Using cmd As New SqliteCommand(sSql, Sqlite())
                If sParam IsNot Nothing Then cmd.Parameters.AddWithValue("@p", sParam)
                Using rdr As SqliteDataReader = cmd.ExecuteReader()
                    While rdr.Read()
                        lst.Add(rdr.GetString(0))
                    End While
                End Using
            End Using
            Return lst
        End Function
    End Class

    Public Class Tables
        Private ReadOnly mlstTables As New List(Of Table)

        Friend Sub New(ByVal oCatalog As Catalog)
            For Each sName As String In oCatalog.ReadNames("SELECT name FROM sqlite_master WHERE type = 'table' ORDER BY name", Nothing)
                mlstTables.Add(New Table(oCatalog, sName))
            Next
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return mlstTables.Count
            End Get
        End Property

        ' By position, or by name (case-insensitive, as Jet names are).
        Default Public ReadOnly Property Item(ByVal Index As Object) As Table
            Get
                If TypeOf Index Is String Then
                    ' A name that matches no table gives Nothing in this stub, unlike ADOX, which
                    ' raises an error.
                    Return mlstTables.Find(Function(t) String.Compare(t.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) = 0)
                End If
                Return mlstTables(CInt(Index))
            End Get
        End Property
    End Class

    Public Class Table
        Private ReadOnly moCatalog As Catalog
        Private ReadOnly msName As String
        Private moColumns As Columns

        Friend Sub New(ByVal oCatalog As Catalog, ByVal sName As String)
            moCatalog = oCatalog
            msName = sName
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return msName
            End Get
        End Property

        Public ReadOnly Property Columns() As Columns
            Get
                If moColumns Is Nothing Then moColumns = New Columns(moCatalog, Me)
                Return moColumns
            End Get
        End Property
    End Class

    Public Class Columns
        Private ReadOnly moCatalog As Catalog
        Private ReadOnly moTable As Table
        Private ReadOnly mlstColumns As New List(Of Column)

        Friend Sub New(ByVal oCatalog As Catalog, ByVal oTable As Table)
            moCatalog = oCatalog
            moTable = oTable
            For Each sName As String In oCatalog.ReadNames("SELECT name FROM pragma_table_info(@p)", oTable.Name)
                mlstColumns.Add(New Column With {.Name = sName})
            Next
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return mlstColumns.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Column
            Get
                If TypeOf Index Is String Then
                    ' An unknown column name gives Nothing here, where ADOX raises an error.
                    Return mlstColumns.Find(Function(c) String.Compare(c.Name, CStr(Index), StringComparison.OrdinalIgnoreCase) = 0)
                End If
                Return mlstColumns(CInt(Index))
            End Get
        End Property

        ' Adds the column to the table in the database at once. SQLite keeps no column
        ' description, and allows zero-length text in every column.
        Public Sub Append(ByVal Item As Object)
            ' A column name passed as a string, which ADOX accepts, throws here; only a Column
            ' object works.
            Dim oColumn As Column = DirectCast(Item, Column)
            Dim sSql As String = "ALTER TABLE " & Quote(moTable.Name) & " ADD COLUMN " & Quote(oColumn.Name)
            ' Only adDate and adBoolean get a declared type; any other column is added with none,
            ' unlike ADOX, which maps every type.
            Select Case oColumn.Type
                Case ADODB.DataTypeEnum.adDate : sSql &= " DATETIME"
                Case ADODB.DataTypeEnum.adBoolean : sSql &= " BOOLEAN"
            End Select
            Dim vDefault As Object = oColumn.Properties("Default").Value
            If vDefault IsNot Nothing AndAlso Not IsDBNull(vDefault) Then
                ' SQLite takes no parameters in a column definition: the default is a quoted literal.
                If TypeOf vDefault Is Boolean Then vDefault = If(CBool(vDefault), 1, 0)
                sSql &= " DEFAULT '" & CStr(vDefault).Replace("'", "''") & "'"
            End If
            If oColumn.Properties("Nullable").Value IsNot Nothing AndAlso Not CBool(oColumn.Properties("Nullable").Value) Then sSql &= " NOT NULL"
            Using cmd As New SqliteCommand(sSql, moCatalog.Sqlite())
                cmd.ExecuteNonQuery()
            End Using
            mlstColumns.Add(oColumn)
        End Sub

        Private Shared Function Quote(ByVal sName As String) As String
            Return """" & sName.Replace("""", """""") & """"
        End Function
    End Class

    Public Class Column
        Public Property Name As String
        Public Property Type As ADODB.DataTypeEnum
        Public Property ParentCatalog As Catalog
        Public ReadOnly Property Properties As New Properties
    End Class

    Public Class Properties
        Private ReadOnly mdicProperties As New Dictionary(Of String, [Property])(StringComparer.OrdinalIgnoreCase)

        ' The provider's properties of a column ("Description", "Nullable", "Default",
        ' "Jet OLEDB:Allow Zero Length", ...), each made on first use.
        Default Public ReadOnly Property Item(ByVal Index As Object) As [Property]
            Get
                Dim oProperty As [Property] = Nothing
                ' Any name yields a new property here, while ADOX raises an error for a property
                ' the provider lacks.
                If Not mdicProperties.TryGetValue(CStr(Index), oProperty) Then
                    oProperty = New [Property]
                    mdicProperties.Add(CStr(Index), oProperty)
                End If
                Return oProperty
            End Get
        End Property
    End Class

    Public Class [Property]
        Public Property Value As Object
    End Class

End Namespace
