' Shared helpers and global state for the loaders: C-string and SQL literal cleanup, file
' attribute lookup that cannot throw, and ADOX schema checks and column creation on an ADODB
' connection. Each schema helper builds a fresh ADOX catalog bound to the caller's connection, so
' that connection must already be open. SQLFixup is built on ReplaceChar, and AddField uses
' DateFormatToUS for date defaults. The public globals and structures are visible to all code in
' the project, with no locking around them.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System
Imports DravoNo

Public Module modGeneral
    Public gsPath As String

    Public goMouse As DravoNo.INSMouse
    Public goTZMgr As DravoNo.INSTimeZoneMgr

    Public gbTestCLSNirvana As Boolean

#Disable Warning BC42303 ' XML comment block is not a valid structure member level declaration
    Public Structure FileImportSettings
        Dim sSymbol As String
        Dim sCountry As String
        Dim sExchange As String
        Dim nSymType As DravoNo.enuSymbolType
        Dim nPeriod As enuPeriodicity
        Dim nCompression As Short
        Dim nTimeZoneID As DravoNo.enuNSTimeZone
        Dim bSingleFile As Boolean
        Dim sFileFullName As String
        Dim sDirectoryName As String
        Dim bCombineFiles As Boolean
        Dim bPartialFile As Boolean
        Dim dFromDate As Date
        Dim dToDate As Date
    End Structure
#Enable Warning BC42303 ' XML comment block is not a valid structure member level declaration

    Public Structure FileImportAdvancedSettings
        Dim sFileHeader As String
        Dim nTimeZoneID As enuNSTimeZone
        Dim sDecimalDelimiter As String
        Dim sGroupingSym As String
        Dim bBarTimeAtOpen As Boolean
        Dim sSeparator As String
        Dim sDateFormat As String
        Dim bAutoDetectDate As Boolean
    End Structure

    Public goAsciiEnconding As System.Text.ASCIIEncoding = New System.Text.ASCIIEncoding


    ''' <summary>
    ''' Cuts the string at the first NUL character and then trims spaces at both ends. For example,
    ''' "AB  " followed by a NUL and then "xyz" returns "AB". A string with no NUL is only trimmed.
    ''' </summary>
    Public Function CString2VB(ByVal s1 As String) As String
        Dim sReturn As String
        Dim nPos As Integer
        nPos = InStr(s1, Chr(0))
        If nPos > 0 Then
            s1 = Left(s1, nPos - 1)
        End If
        sReturn = Trim(s1)
        CString2VB = sReturn
    End Function

    ''' <summary>
    ''' The result is set to Normal before GetAttr runs, so a missing or inaccessible path returns
    ''' Normal instead of raising an error.
    ''' </summary>
    Public Function SafeGetAttr(ByVal sPath As String) As FileAttribute
        Dim e As Exception

        Try
            SafeGetAttr = FileAttribute.Normal
            SafeGetAttr = GetAttr(sPath)
        Catch e
            Err.Clear()
        End Try
    End Function

    ' ---------------------------------------------------------------------
    ' Purp: Replace occurrences of sChar with sReplace
    '       within the string variable sStr
    ' ---------------------------------------------------------------------
    ' Args: sStr       - string variable (IN/OUT)
    '       sChar      - character to be replaced
    '       sReplace   - character to replace with
    '       nCompareMode
    '                  - vbBinaryCompare|vbTextCompare
    '       bAll       - if set to True, the search starts again at the
    '                    beginning of the string after each replacement,
    '                    otherwise it goes on after the inserted text
    ' ---------------------------------------------------------------------
    Public Sub ReplaceChar(ByRef sStr As String, _
    ByVal sChar As String, _
    ByVal sReplace As String, _
    ByVal nCompareMode As CompareMethod, _
    ByVal bAll As Boolean)

        Dim nPos As Integer
        Dim nCount As Integer
        Dim sTemp As String

        ' The cap only counts passes in restart mode, where a replacement that still contains
        ' sChar would otherwise be found again at every pass.
        Const MAX_REPLACEMENT As Integer = 200

        nCount = 0
        nPos = InStr(1, sStr, sChar, nCompareMode)
        Do While nPos > 0 And nCount < MAX_REPLACEMENT
            sTemp = Left$(sStr, nPos - 1)
            sTemp = sTemp & sReplace
            sTemp = sTemp & Mid$(sStr, nPos + Len(sChar))
            sStr = sTemp
            If bAll Then
                nPos = InStr(1, sStr, sChar, nCompareMode)
                nCount = nCount + 1
            Else
                ' In forward mode the search resumes just past the inserted text. For example,
                ' with sStr "a'b", sChar "'" and sReplace "''", the first match is at 2, giving
                ' "a''b", and the next search starts at 4 and finds nothing.
                nPos = InStr(nPos + Len(sReplace), sStr, sChar, nCompareMode)
            End If
        Loop
    End Sub

    ' ---------------------------------------------------------------------
    ' Purp: Convert any character which causes SQL to error off into a character
    '       which will not.
    ' ---------------------------------------------------------------------
    ' Args: sStr       - string variable (IN/OUT)
    ' ---------------------------------------------------------------------
    Public Function SQLFixup(ByVal sStr As String) As String
        'SQL chokes on quotes if they appear by themselves, thus the following code changes them to 
        'the equivalent Chr() function thus "'" --> Chr(39). 
        ReplaceChar(sStr, "'", "' & Chr(39)  & '", CompareMethod.Binary, False)

        ' Forward mode is needed here because each replacement itself contains a quote. For
        ' example, O'Neil becomes O' & Chr(39)  & 'Neil.
        ReplaceChar(sStr, "|", "' & Chr(124)  & '", CompareMethod.Binary, False)

        SQLFixup = sStr
    End Function

    ''' <summary>
    ''' The table names are scanned case-insensitively. If no name matches, the function returns its
    ''' default of False.
    ''' </summary>
    Public Function TableExists(ByVal oConnection As ADODB.Connection, ByVal sTable As String) As Boolean
        Dim catDB As New ADOX.Catalog
        Dim i As Integer

        catDB.ActiveConnection = oConnection

        For i = 0 To catDB.Tables.Count - 1
            If (StrComp(catDB.Tables.Item(i).Name, sTable, CompareMethod.Text) = 0) Then
                TableExists = True
                Exit For
            End If
        Next
    End Function

    Public Function FieldExists(ByVal oConnection As ADODB.Connection, ByVal sTable As String, ByVal sField As String) As Boolean
        Dim catDB As New ADOX.Catalog
        Dim i As Integer, j As Integer

        catDB.ActiveConnection = oConnection

        For i = 0 To catDB.Tables.Count - 1
            If (StrComp(catDB.Tables.Item(i).Name, sTable, CompareMethod.Text) = 0) Then
                ' After a name matches, the table is fetched from the catalog by that name. Its
                ' columns are then compared case-insensitively, and the function returns True at
                ' the first match.
                For j = 0 To CType(catDB.Tables(sTable), ADOX.Table).Columns.Count - 1
                    If (StrComp(CType(catDB.Tables(sTable), ADOX.Table).Columns(j).Name, sField, CompareMethod.Text) = 0) Then
                        FieldExists = True
                        Exit Function
                    End If
                Next
            End If
        Next
    End Function

    ''' <summary>
    ''' A new column is attached to a catalog bound to the connection. The Jet OLEDB property it
    ''' sets means this expects a Jet provider. Appending the column to the named table adds the
    ''' field to the database.
    ''' </summary>
    Public Sub AddField(ByVal oConnection As ADODB.Connection, ByVal sTable As String, ByVal sFieldName As String, ByVal nType As DataTypeEnum, ByVal bNullable As Boolean, ByVal bAllowZeroLength As Boolean, ByVal vDefault As Object, ByVal sDescription As String)
        Dim catDB As New ADOX.Catalog
        Dim objColumn As New ADOX.Column

        catDB.ActiveConnection = oConnection

        objColumn.ParentCatalog = catDB
        objColumn.Name = sFieldName
        objColumn.Type = nType
        objColumn.Properties("Description").Value = sDescription
        objColumn.Properties("Nullable").Value = bNullable
        objColumn.Properties("Jet OLEDB:Allow Zero Length").Value = bAllowZeroLength
        ' A date default given as text is parsed with CDate under the current culture. It is then
        ' rewritten as month/day/year by DateFormatToUS, so the default is stored in US order.
        If (nType = DataTypeEnum.adDate) And (TypeOf vDefault Is String) Then
            objColumn.Properties("Default").Value = DateFormatToUS(CDate(vDefault))
        ElseIf nType = DataTypeEnum.adBoolean Then
            objColumn.Properties("Default").Value = CBool(vDefault)
        Else
            objColumn.Properties("Default").Value = vDefault
        End If
        catDB.Tables(sTable).Columns.Append(objColumn)
    End Sub

    ''' <summary>
    ''' The parts are joined with fixed zero padding, independent of culture. For example, month 3,
    ''' day 5 at 9:07:02 yields "03/05/" followed by the four-digit year and " 09:07:02".
    ''' </summary>
    Public Function DateFormatToUS(ByVal dDate As Date) As String
        DateFormatToUS = Format(Month(dDate), "00") & "/" & Format(Day(dDate), "00") & "/" & Format(Year(dDate), "0000") & " " & Format(Hour(dDate), "00") & ":" & Format(Minute(dDate), "00") & ":" & Format(Second(dDate), "00")
    End Function

End Module
