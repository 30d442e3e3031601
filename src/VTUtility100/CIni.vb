Imports System.Globalization
Imports System.IO

''' <summary>
''' The program's settings store. An instance keeps section/item/value rows in a table (usually
''' "INI") of one of the program's database files (New(sDBPath, sTable), or Initialize with an
''' open database); values come back in the type of the default that the caller gives. The shared
''' and *IniVB6 members read and write plain INI text files.
''' </summary>
Public Class CIni
    Implements DravoNo.INSINI

    Private moDB As dao.Database
    Private msTable As String = "INI"
    Private mbOwnDB As Boolean

    Public Sub New()
    End Sub

    ''' <summary>Opens (or makes) the database file sDBPath and its settings table sTable.</summary>
    Public Sub New(ByVal sDBPath As String, Optional ByVal sTable As String = "INI")
        Dim oEngine As New dao.DBEngineClass
        If File.Exists(sDBPath.Replace("\"c, Path.DirectorySeparatorChar)) Then
            moDB = oEngine.OpenDatabase(sDBPath)
        Else
            ' A database made for the first time may be the first file of its folder (a new profile's).
            Directory.CreateDirectory(Path.GetDirectoryName(sDBPath.Replace("\"c, Path.DirectorySeparatorChar)))
            moDB = oEngine.CreateDatabase(sDBPath, String.Empty)
        End If
        mbOwnDB = True
        msTable = sTable
        EnsureTable()
    End Sub

    <CLSCompliant(False)> _
    Public Sub Initialize(ByVal oDB As dao.Database, ByVal sPath As String) Implements DravoNo.INSINI.Initialize
        moDB = oDB
        mbOwnDB = False
        If Not String.IsNullOrEmpty(sPath) Then msTable = sPath
        EnsureTable()
    End Sub

    Private Sub EnsureTable()
        moDB.Execute("CREATE TABLE IF NOT EXISTS [" & msTable & "] ([Section] TEXT(255), [Item] TEXT(255), [Value] MEMO)")
    End Sub

    ' ---- the table ----

    ''' <summary>
    ''' Moves rs forward, starting at its current row, to the first row of section sSection whose
    ''' item is sItem (any item with bAnyItem), both compared case-insensitively. False, with rs at
    ''' EOF, when there is none.
    ''' </summary>
    Private Shared Function MoveToRow(ByVal rs As dao.Recordset, ByVal sSection As String, ByVal sItem As String, Optional ByVal bAnyItem As Boolean = False) As Boolean
        Do While Not rs.EOF
            If String.Equals(CStr(rs.Fields("Section").Value), sSection, StringComparison.OrdinalIgnoreCase) AndAlso _
               (bAnyItem OrElse String.Equals(CStr(rs.Fields("Item").Value), sItem, StringComparison.OrdinalIgnoreCase)) Then Return True
            rs.MoveNext()
        Loop
        Return False
    End Function

    ''' <summary>The stored value, or Nothing when the section has no such item.</summary>
    Private Function ReadValue(ByVal sSection As String, ByVal sItem As String) As Object
        Dim rs As dao.Recordset = moDB.OpenRecordset("SELECT [Section], [Item], [Value] FROM [" & msTable & "]", dao.RecordsetTypeEnum.dbOpenSnapshot)
        Try
            If Not MoveToRow(rs, sSection, sItem) Then Return Nothing
            Dim oValue As Object = rs.Fields("Value").Value
            Return If(IsDBNull(oValue), Nothing, oValue)
        Finally
            rs.Close()
        End Try
    End Function

    ''' <summary>Sets the value in the item's first row; adds a row when the section has no such item.</summary>
    Private Sub WriteValue(ByVal sSection As String, ByVal sItem As String, ByVal oValue As Object)
        Dim rs As dao.Recordset = moDB.OpenRecordset("SELECT [Section], [Item], [Value] FROM [" & msTable & "]", dao.RecordsetTypeEnum.dbOpenDynaset)
        Try
            If MoveToRow(rs, sSection, sItem) Then
                rs.Edit()
            Else
                rs.AddNew()
                rs.Fields("Section").Value = sSection
                rs.Fields("Item").Value = sItem
            End If
            rs.Fields("Value").Value = oValue
            rs.Update()
        Finally
            rs.Close()
        End Try
    End Sub

    ''' <summary>Deletes every row of the item (of the whole section when sItem is Nothing).</summary>
    Private Sub DeleteRows(ByVal sSection As String, ByVal sItem As String)
        Dim rs As dao.Recordset = moDB.OpenRecordset("SELECT [Section], [Item] FROM [" & msTable & "]", dao.RecordsetTypeEnum.dbOpenDynaset)
        Try
            Do While MoveToRow(rs, sSection, sItem, sItem Is Nothing)
                rs.Delete()
                rs.MoveNext()
            Loop
        Finally
            rs.Close()
        End Try
    End Sub

    Private Shared Function ToText(ByVal oValue As Object) As String
        If oValue Is Nothing Then Return String.Empty
        If TypeOf oValue Is Date Then Return CDate(oValue).ToString("o", CultureInfo.InvariantCulture)
        If TypeOf oValue Is [Enum] Then Return Convert.ToInt64(oValue).ToString(CultureInfo.InvariantCulture)
        If TypeOf oValue Is IFormattable Then Return CType(oValue, IFormattable).ToString(If(TypeOf oValue Is Single OrElse TypeOf oValue Is Double, "R", Nothing), CultureInfo.InvariantCulture)
        Return oValue.ToString()
    End Function

    Private Shared Function FromText(ByVal sValue As String, ByVal oType As Type) As Object
        If oType Is GetType(Object) OrElse oType Is GetType(String) Then Return sValue
        If oType Is GetType(Date) Then Return Date.Parse(sValue, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind)
        If oType.IsEnum Then Return [Enum].ToObject(oType, Convert.ToInt64(sValue, CultureInfo.InvariantCulture))
        Return Convert.ChangeType(sValue, oType, CultureInfo.InvariantCulture)
    End Function

    ' ---- what the program calls ----

    ''' <summary>The item's value in the type of oDefault; oDefault when the item is missing.</summary>
    Public Function LoadData(Of T)(ByVal sSection As String, ByVal sItem As String, ByVal oDefault As T) As T
        Dim oValue As Object = ReadValue(sSection, sItem)
        If oValue Is Nothing Then Return oDefault
        Return CType(FromText(CStr(oValue), If(oDefault Is Nothing, GetType(T), oDefault.GetType())), T)
    End Function

    Public Sub SaveData(ByVal sSection As String, ByVal sItem As String, ByVal oValue As Object)
        WriteValue(sSection, sItem, ToText(oValue))
    End Sub

    ''' <summary>Keeps a form's place and size under the section of its name (or sName).</summary>
    Public Sub SaveFormPosition(ByVal oForm As Form, Optional ByVal sName As String = Nothing)
        Dim sSection As String = If(sName, oForm.Name)
        Dim oBounds As Drawing.Rectangle = If(oForm.WindowState = FormWindowState.Normal, oForm.Bounds, oForm.RestoreBounds)
        SaveData(sSection, "Left", oBounds.Left)
        SaveData(sSection, "Top", oBounds.Top)
        SaveData(sSection, "Width", oBounds.Width)
        SaveData(sSection, "Height", oBounds.Height)
    End Sub

    ''' <summary>Puts a form back where SaveFormPosition left it; the given place and size otherwise.</summary>
    Public Sub RestoreFormPosition(ByVal oForm As Form, ByVal oDefaultLocation As Drawing.Point, ByVal oDefaultSize As Drawing.Size, Optional ByVal sName As String = Nothing)
        Dim sSection As String = If(sName, oForm.Name)
        oForm.Location = New Drawing.Point(LoadData(sSection, "Left", oDefaultLocation.X), LoadData(sSection, "Top", oDefaultLocation.Y))
        oForm.Size = New Drawing.Size(LoadData(sSection, "Width", oDefaultSize.Width), LoadData(sSection, "Height", oDefaultSize.Height))
    End Sub

    Public Sub SaveColorDialogCustomColors(ByVal oDialog As ColorDialog)
        Dim asColors As New List(Of String)
        For Each nColor As Integer In oDialog.CustomColors
            asColors.Add(nColor.ToString(CultureInfo.InvariantCulture))
        Next
        SaveData("ColorDialog", "CustomColors", String.Join(",", asColors))
    End Sub

    Public Sub LoadColorDialogCustomColors(ByVal oDialog As ColorDialog)
        Dim sColors As String = LoadData("ColorDialog", "CustomColors", String.Empty)
        If sColors = String.Empty Then Return
        oDialog.CustomColors = Array.ConvertAll(sColors.Split(","c), Function(s) Integer.Parse(s, CultureInfo.InvariantCulture))
    End Sub

    ''' <summary>Closes the database file if this instance opened it.</summary>
    Public Sub Dispose() Implements DravoNo.INSINI.Dispose
        If mbOwnDB AndAlso Not moDB Is Nothing Then moDB.Close()
        moDB = Nothing
    End Sub

    ' ---- INSINI ----

    Public Sub DeleteSection(ByVal sSection As String) Implements DravoNo.INSINI.DeleteSection
        DeleteRows(sSection, Nothing)
    End Sub

    Public Sub DeleteItem(ByVal sSection As String, ByVal sItem As String) Implements DravoNo.INSINI.DeleteItem
        DeleteRows(sSection, sItem)
    End Sub

    Public Sub SaveDate(ByVal sSection As String, ByVal sItem As String, ByVal dData As Date) Implements DravoNo.INSINI.SaveDate
        SaveData(sSection, sItem, dData)
    End Sub

    Public Function LoadDate(ByVal sSection As String, ByVal sItem As String, ByVal dDefaultData As Date) As Date Implements DravoNo.INSINI.LoadDate
        Return LoadData(sSection, sItem, dDefaultData)
    End Function

    Public Sub SaveString(ByVal sSection As String, ByVal sItem As String, ByVal sData As String) Implements DravoNo.INSINI.SaveString
        SaveData(sSection, sItem, sData)
    End Sub

    Public Function LoadString(ByVal sSection As String, ByVal sItem As String, ByVal sDefaultData As String) As String Implements DravoNo.INSINI.LoadString
        Return LoadData(sSection, sItem, sDefaultData)
    End Function

    Public Sub SaveBoolean(ByVal sSection As String, ByVal sItem As String, ByVal bData As Boolean) Implements DravoNo.INSINI.SaveBoolean
        SaveData(sSection, sItem, bData)
    End Sub

    Public Function LoadBoolean(ByVal sSection As String, ByVal sItem As String, ByVal bDefaultData As Boolean) As Boolean Implements DravoNo.INSINI.LoadBoolean
        Return LoadData(sSection, sItem, bDefaultData)
    End Function

    Public Sub SaveLong(ByVal sSection As String, ByVal sItem As String, ByVal nData As Integer) Implements DravoNo.INSINI.SaveLong
        SaveData(sSection, sItem, nData)
    End Sub

    Public Function LoadLong(ByVal sSection As String, ByVal sItem As String, ByVal nDefaultData As Integer) As Integer Implements DravoNo.INSINI.LoadLong
        Return LoadData(sSection, sItem, nDefaultData)
    End Function

    Public Sub SaveSingle(ByVal sSection As String, ByVal sItem As String, ByVal fData As Single) Implements DravoNo.INSINI.SaveSingle
        SaveData(sSection, sItem, fData)
    End Sub

    Public Function LoadSingle(ByVal sSection As String, ByVal sItem As String, ByVal fDefaultData As Single) As Single Implements DravoNo.INSINI.LoadSingle
        Return LoadData(sSection, sItem, fDefaultData)
    End Function

    ''' <summary>Keeps a serializable object as its binary serialization.</summary>
    Public Sub SaveBlob(ByVal sSection As String, ByVal sItem As String, ByVal oBlob As Object) Implements DravoNo.INSINI.SaveBlob
        Using oStream As New MemoryStream
            Dim oFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            oFormatter.Serialize(oStream, oBlob)
            WriteValue(sSection, sItem, oStream.ToArray())
        End Using
    End Sub

    ''' <summary>The object kept by SaveBlob (types of the VT libraries bind to this one); oBlob when missing.</summary>
    Public Function LoadBlob(ByVal sSection As String, ByVal sItem As String, ByVal oBlob As Object) As Object Implements DravoNo.INSINI.LoadBlob
        Dim abData As Byte() = TryCast(ReadValue(sSection, sItem), Byte())
        If abData Is Nothing Then Return oBlob
        Using oStream As New MemoryStream(abData)
            Dim oFormatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            oFormatter.Binder = New CDeserializationBinder
            Return oFormatter.Deserialize(oStream)
        End Using
    End Function

    ''' <summary>
    ''' Copies the rows of table sTable from the database file sSourceName into the same table of
    ''' dbDest (only the rows of section sSection when one is given). True when done.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Function CopyTableDataFromExternalDB(ByVal dbDest As dao.Database, ByVal sTable As String, ByVal sSourceName As String, ByVal sSection As String) As Boolean Implements DravoNo.INSINI.CopyTableDataFromExternalDB
        Dim dbSource As dao.Database = New dao.DBEngineClass().OpenDatabase(sSourceName)
        Try
            Dim rsSource As dao.Recordset = dbSource.OpenRecordset("SELECT * FROM [" & sTable & "]", dao.RecordsetTypeEnum.dbOpenSnapshot)
            Dim rsDest As dao.Recordset = dbDest.OpenRecordset("SELECT * FROM [" & sTable & "]", dao.RecordsetTypeEnum.dbOpenDynaset)
            Do While Not rsSource.EOF
                If String.IsNullOrEmpty(sSection) OrElse String.Equals(CStr(rsSource.Fields("Section").Value), sSection, StringComparison.OrdinalIgnoreCase) Then
                    rsDest.AddNew()
                    For i As Integer = 0 To rsSource.Fields.Count - 1
                        rsDest.Fields(rsSource.Fields(i).Name).Value = rsSource.Fields(i).Value
                    Next
                    rsDest.Update()
                End If
                rsSource.MoveNext()
            Loop
            rsSource.Close()
            rsDest.Close()
            Return True
        Finally
            dbSource.Close()
        End Try
    End Function

    ' ---- plain INI files ----

    ''' <summary>The section that the INI line "[section]" heads, or Nothing when sLine heads none.</summary>
    Private Shared Function IniSectionOf(ByVal sLine As String) As String
        Dim sTrim As String = sLine.Trim()
        If Not (sTrim.StartsWith("[") AndAlso sTrim.EndsWith("]")) Then Return Nothing
        Return sTrim.Substring(1, sTrim.Length - 2).Trim()
    End Function

    ''' <summary>True when sLine is the INI line "sItem=value" (the item compared case-insensitively).</summary>
    Private Shared Function IsIniItem(ByVal sLine As String, ByVal sItem As String) As Boolean
        Dim nEq As Integer = sLine.IndexOf("="c)
        Return nEq >= 0 AndAlso String.Equals(sLine.Substring(0, nEq).Trim(), sItem, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>The value of sItem in [sSection] of the INI file sPath; sDefault when missing.</summary>
    Public Shared Function LoadStringFromIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sDefault As String) As String
        Dim sLocal As String = sPath.Replace("\"c, Path.DirectorySeparatorChar)
        If Not File.Exists(sLocal) Then Return sDefault
        Dim bInSection As Boolean
        For Each sLine As String In File.ReadAllLines(sLocal)
            Dim sLineSection As String = IniSectionOf(sLine)
            If sLineSection IsNot Nothing Then
                bInSection = String.Equals(sLineSection, sSection, StringComparison.OrdinalIgnoreCase)
            ElseIf bInSection AndAlso IsIniItem(sLine, sItem) Then
                Return sLine.Substring(sLine.IndexOf("="c) + 1).Trim()
            End If
        Next
        Return sDefault
    End Function

    ''' <summary>Sets sItem in [sSection] of the INI file sPath, adding the section or item as needed.</summary>
    Public Shared Sub SaveStringToIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sValue As String)
        Dim sLocal As String = sPath.Replace("\"c, Path.DirectorySeparatorChar)
        Dim colLines As New List(Of String)
        If File.Exists(sLocal) Then colLines.AddRange(File.ReadAllLines(sLocal))
        Dim nSection As Integer = -1
        Dim nEnd As Integer = colLines.Count
        For i As Integer = 0 To colLines.Count - 1
            Dim sLineSection As String = IniSectionOf(colLines(i))
            If sLineSection IsNot Nothing Then
                If nSection >= 0 Then
                    nEnd = i
                    Exit For
                End If
                If String.Equals(sLineSection, sSection, StringComparison.OrdinalIgnoreCase) Then nSection = i
            ElseIf nSection >= 0 AndAlso IsIniItem(colLines(i), sItem) Then
                colLines(i) = sItem & "=" & sValue
                File.WriteAllLines(sLocal, colLines.ToArray())
                Return
            End If
        Next
        If nSection < 0 Then
            colLines.Add("[" & sSection & "]")
            nEnd = colLines.Count
        End If
        colLines.Insert(nEnd, sItem & "=" & sValue)
        File.WriteAllLines(sLocal, colLines.ToArray())
    End Sub

    Public Sub SaveStringToIniVB6(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sValue As String) Implements DravoNo.INSINI.SaveStringToIniVB6
        SaveStringToIni(sPath, sSection, sItem, sValue)
    End Sub

    Public Function LoadStringFromIniVB6(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal sDefault As String) As String Implements DravoNo.INSINI.LoadStringFromIniVB6
        Return LoadStringFromIni(sPath, sSection, sItem, sDefault)
    End Function

    Public Function LoadStringBooleanFromIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal bDefault As Boolean) As Boolean Implements DravoNo.INSINI.LoadStringBooleanFromIni
        Dim bValue As Boolean
        If Boolean.TryParse(LoadStringFromIni(sPath, sSection, sItem, CStr(bDefault)), bValue) Then Return bValue
        Return bDefault
    End Function

    Public Sub SaveStringBooleanToIni(ByVal sPath As String, ByVal sSection As String, ByVal sItem As String, ByVal bNewValue As Boolean) Implements DravoNo.INSINI.SaveStringBooleanToIni
        SaveStringToIni(sPath, sSection, sItem, CStr(bNewValue))
    End Sub

End Class
