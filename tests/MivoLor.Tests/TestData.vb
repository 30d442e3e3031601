Imports System.Globalization
Imports System.IO
Imports DravoNo
Imports MivoLor
Imports VTUtility100

''' <summary>
''' A data folder and a vendor folder of the test's own, with the library set up over them as the
''' program's start sets it up (refused licences, no option entitlement).
''' </summary>
Friend Class CTestLibrary
    Public ReadOnly DataPath As String
    Public ReadOnly VendorPath As String
    Public ReadOnly Batch As New CBatchDownload

    Public Sub New()
        Dim sRoot As String = Path.Combine(Path.GetTempPath(), "MivoLorTests", Guid.NewGuid.ToString("N"))
        DataPath = Path.Combine(sRoot, "Database")
        VendorPath = Path.Combine(sRoot, "Vendor")
        Directory.CreateDirectory(VendorPath)
        modUtilityMain.goGlobals = New CGlobals
        modUtilityMain.goOptionsDataTracing = New CTracing("OptionsData")
        modUtilityMain.goOmniDataDownload = New OmniDataDownload.COmniDataDownload(VendorPath)
        modNSDataMain.goSecurity = New VTVotingEngine100.CSecurity
        Batch.Initialize(DataPath, "", "", False)
    End Sub

    ''' <summary>Daily bars of the symbol in the vendor's file, one a weekday up to today: the closes given, open/high/low around them, volume 1,000,000.</summary>
    Public Sub WriteBars(ByVal sSymbol As String, ByVal afCloses() As Single)
        Dim colLines As New List(Of String) From {"Date,Time,Open,High,Low,Close,Volume"}
        Dim dDate As Date = Today
        Dim colDates As New List(Of Date)
        While colDates.Count < afCloses.Length
            If dDate.DayOfWeek <> DayOfWeek.Saturday AndAlso dDate.DayOfWeek <> DayOfWeek.Sunday Then colDates.Insert(0, dDate)
            dDate = dDate.AddDays(-1)
        End While
        For i As Integer = 0 To afCloses.Length - 1
            colLines.Add(String.Format(CultureInfo.InvariantCulture, "{0:yyyy-MM-dd},,{1},{2},{3},{4},1000000", colDates(i), afCloses(i) - 0.5, afCloses(i) + 1, afCloses(i) - 1, afCloses(i)))
        Next
        File.WriteAllLines(Path.Combine(VendorPath, sSymbol & ".csv"), colLines)
    End Sub

    ''' <summary>
    ''' The program's US symbol database (installed data) with these rows: symbol, exchange,
    ''' status ("A" active) and PE.
    ''' </summary>
    Public Sub WriteSymbols(ByVal aoRows()() As Object)
        Dim sFile As String = goDBCD.GetSymbolsDatabaseName("US", enuSymbolType.enuSecurity)
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        Dim oDB As dao.Database = New dao.DBEngineClass().CreateDatabase(sFile, "")
        oDB.Execute("CREATE TABLE [Symbols] ([Symbol] TEXT, [Name] TEXT, [Country] TEXT, [Exchange] TEXT, [Type] INTEGER, [Status] TEXT, [StaticLists] TEXT, [PE] DOUBLE, [Classification] TEXT, [OmniDataClass] TEXT, [MGSECT] TEXT, [MG_IG2] TEXT, [MG_IG3] INTEGER)")
        oDB.Execute("CREATE TABLE [IndustryGroups] ([GroupId] INTEGER, [GroupName] TEXT)")
        Dim oRS As dao.Recordset = oDB.OpenRecordset("Symbols")
        For Each aoRow As Object() In aoRows
            oRS.AddNew()
            oRS.Fields("Symbol").Value = aoRow(0)
            oRS.Fields("Name").Value = aoRow(0) & " Inc."
            oRS.Fields("Country").Value = "US"
            oRS.Fields("Exchange").Value = aoRow(1)
            oRS.Fields("Type").Value = CInt(enuSymbolType.enuSecurity)
            oRS.Fields("Status").Value = aoRow(2)
            oRS.Fields("PE").Value = aoRow(3)
            oRS.Update()
        Next
        oDB.Close()
    End Sub

    ''' <summary>n closes alternating around fLevel (up and down by fSwing), so that the symbol has a volatility.</summary>
    Public Shared Function Closes(ByVal n As Integer, ByVal fLevel As Single, ByVal fSwing As Single) As Single()
        Dim afCloses(n - 1) As Single
        For i As Integer = 0 To n - 1
            afCloses(i) = fLevel + If(i Mod 2 = 0, fSwing, -fSwing)
        Next
        Return afCloses
    End Function
End Class

''' <summary>The program's process status line, as the symbol lists write their progress to it.</summary>
Friend Class CTestProcessStatus
    Implements IOTProcessStatus
    Public Property ProcessMajor As String Implements IOTProcessStatus.ProcessMajor
    Public Property ProcessIsCancelable As Boolean Implements IOTProcessStatus.ProcessIsCancelable
End Class
