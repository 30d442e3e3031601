Imports System.Drawing
Imports System.Drawing.Printing
Imports DravoNo
Imports VTUtility100

''' <summary>
''' The chart book of the world map (CWorld.Book): pages of charts, one of them current, whose
''' charts are open in the main window. The map shows the book beside the world (its pages, the
''' current one marked), and its popup menu adds pages and charts, copies a page's layout, renames,
''' prints and deletes pages. The book is kept in the [Chart Book] section of the program's INI.
''' </summary>
Public Class CBook

    Private Const BOOK_SECTION As String = "Chart Book"
    ''' <summary>The book's width on the map, the height of its title and of each page's line.</summary>
    Private Const BOOK_WIDTH As Integer = 180
    Friend Const LINE_HEIGHT As Integer = 18

    Private ReadOnly mcolPages As New List(Of CPage)
    Private moCurrentPage As CPage
    Private moWindow As Form
    Private moCorner As Point

    Public ReadOnly Property Pages() As List(Of CPage)
        Get
            Return New List(Of CPage)(mcolPages)
        End Get
    End Property

    ''' <summary>The page whose charts are open; Nothing when the book has no page.</summary>
    Public ReadOnly Property CurrentPage() As CPage
        Get
            Return moCurrentPage
        End Get
    End Property

    ''' <summary>From now on the current page's charts open in oMainWindow: those of the current page open now.</summary>
    Public Sub Initialize(ByVal oMainWindow As Form)
        moWindow = oMainWindow
        If moCurrentPage IsNot Nothing Then moCurrentPage.Show(moWindow)
    End Sub

    ''' <summary>Makes oPage the current page: the charts of the page shown before close, its own open.</summary>
    Public Sub SelectPage(ByVal oPage As CPage)
        If oPage Is moCurrentPage Then Return
        If moCurrentPage IsNot Nothing Then moCurrentPage.Hide()
        moCurrentPage = oPage
        If moCurrentPage IsNot Nothing AndAlso moWindow IsNot Nothing Then moCurrentPage.Show(moWindow)
        Changed()
    End Sub

    ''' <summary>A new empty page at the end of the book, which becomes the current page.</summary>
    Public Function NewPage() As CPage
        NewPage = AddPage(New CPage(NewPageName()))
        SelectPage(NewPage)
    End Function

    Private Function NewPageName() As String
        Dim nPage As Integer = mcolPages.Count + 1
        Do While mcolPages.Any(Function(p) p.Name = modLocalize.TL("Page") & " " & nPage)
            nPage += 1
        Loop
        Return modLocalize.TL("Page") & " " & nPage
    End Function

    Private Function AddPage(ByVal oPage As CPage) As CPage
        mcolPages.Add(oPage)
        AddHandler oPage.Changed, AddressOf Page_Changed
        Return oPage
    End Function

    Private Sub Page_Changed(ByVal oPage As CPage)
        Changed()
    End Sub

    ''' <summary>
    ''' Puts a chart of the symbol (CChart.OfSymbol) on the current page (a new page when the book
    ''' has none). Nothing when the data has no bars for it.
    ''' </summary>
    Public Function AddChart(ByVal sSymbol As String) As CChart
        AddChart = CChart.OfSymbol(sSymbol)
        If AddChart Is Nothing Then Return Nothing
        If moCurrentPage Is Nothing Then NewPage()
        ' Right of the book on the map, each new chart a little below and right of the page's last,
        ' moved back as far as it must be to stay inside the map (the main window's MDI area).
        Dim nStep As Integer = 24 * (moCurrentPage.Charts.Count Mod 10)
        Dim oMap As Size = If(moWindow Is Nothing, New Size(Integer.MaxValue, Integer.MaxValue), moWindow.Controls.OfType(Of MdiClient)().First().ClientSize)
        AddChart.Bounds = New Rectangle(Math.Max(0, Math.Min(Bounds.Right + 10 + nStep, oMap.Width - AddChart.Bounds.Width)), Math.Max(0, Math.Min(Bounds.Top + nStep, oMap.Height - AddChart.Bounds.Height)), AddChart.Bounds.Width, AddChart.Bounds.Height)
        moCurrentPage.AddChart(AddChart)
        Changed()
    End Function

    ''' <summary>A new page with the current page's layout (its charts at their places), which becomes the current page.</summary>
    Public Function CopyLayout() As CPage
        If moCurrentPage Is Nothing Then Return Nothing
        CopyLayout = AddPage(moCurrentPage.CopyLayout(NewPageName()))
        SelectPage(CopyLayout)
    End Function

    Public Sub RenamePage(ByVal oPage As CPage, ByVal sName As String)
        oPage.Name = sName
        Changed()
    End Sub

    ''' <summary>Removes the page and closes its charts; the page before it (else the first) becomes the current page.</summary>
    Public Sub DeletePage(ByVal oPage As CPage)
        Dim nIndex As Integer = mcolPages.IndexOf(oPage)
        If nIndex < 0 Then Return
        For Each oChart As CChart In oPage.Charts
            oPage.RemoveChart(oChart)
        Next
        oPage.Hide()
        RemoveHandler oPage.Changed, AddressOf Page_Changed
        mcolPages.RemoveAt(nIndex)
        If oPage Is moCurrentPage Then
            moCurrentPage = Nothing
            SelectPage(If(mcolPages.Count = 0, Nothing, mcolPages(Math.Max(0, nIndex - 1))))
        End If
        Changed()
    End Sub

    ''' <summary>
    ''' Prints the page through the framework's printing: its charts in their layout, scaled to the
    ''' paper, under the page's name. With sFileName the printer prints into that file.
    ''' </summary>
    Public Sub Print(ByVal oPage As CPage, ByVal sFileName As String)
        Using oDocument As New PrintDocument
            oDocument.DocumentName = oPage.Name
            If Not String.IsNullOrEmpty(sFileName) Then
                oDocument.PrinterSettings.PrintToFile = True
                oDocument.PrinterSettings.PrintFileName = sFileName
            End If
            AddHandler oDocument.PrintPage, Sub(sender As Object, e As PrintPageEventArgs) PrintPage(oPage, e)
            oDocument.Print()
        End Using
    End Sub

    ''' <summary>
    ''' The page drawn as one picture (at twice the printer's 1/100 inch) and put on the paper: the
    ''' printing surface under Mono loses text drawn beside pictures.
    ''' </summary>
    Private Shared Sub PrintPage(ByVal oPage As CPage, ByVal e As PrintPageEventArgs)
        Const SCALE As Integer = 2
        Dim oArea As Rectangle = e.MarginBounds
        Using oSheet As New Bitmap(oArea.Width * SCALE, oArea.Height * SCALE), g As Graphics = Graphics.FromImage(oSheet)
            g.Clear(Color.White)
            g.ScaleTransform(SCALE, SCALE)
            Dim nTitle As Integer
            Using oFont As New Font(FontFamily.GenericSansSerif, 12.0!, FontStyle.Bold)
                g.DrawString(oPage.Name, oFont, Brushes.Black, 0, 0)
                nTitle = CInt(g.MeasureString(oPage.Name, oFont).Height) + 4
            End Using
            Dim colCharts As List(Of CChart) = oPage.Charts
            If colCharts.Count > 0 Then
                Dim oLayout As Rectangle = colCharts.Select(Function(c) c.CurrentBounds).Aggregate(AddressOf Rectangle.Union)
                Dim fScale As Single = Math.Min(oArea.Width / CSng(oLayout.Width), (oArea.Height - nTitle) / CSng(oLayout.Height))
                For Each oChart As CChart In colCharts
                    If oChart.Data Is Nothing Then oChart.LoadData()
                    Dim oBounds As Rectangle = oChart.CurrentBounds
                    Dim oTarget As New RectangleF((oBounds.Left - oLayout.Left) * fScale, nTitle + (oBounds.Top - oLayout.Top) * fScale, oBounds.Width * fScale, oBounds.Height * fScale)
                    Using oImage As Bitmap = oChart.Render(oBounds.Size)
                        g.DrawImage(oImage, oTarget)
                    End Using
                    g.DrawRectangle(Pens.Black, oTarget.X, oTarget.Y, oTarget.Width, oTarget.Height)
                Next
            End If
            e.Graphics.DrawImage(oSheet, oArea)
        End Using
        e.HasMorePages = False
    End Sub

    ''' <summary>The book changed: it is kept, and the map shows it again.</summary>
    Private Sub Changed()
        Save()
        If goUserInterface IsNot Nothing Then goUserInterface.Render()
    End Sub

    ' ---- the book on the map ----

    ''' <summary>Places the book on the map with its top-left corner at (nX, nY).</summary>
    Public Sub Layout(ByVal nX As Integer, ByVal nY As Integer)
        moCorner = New Point(nX, nY)
    End Sub

    ''' <summary>Where the map shows the book: its title, then a line for each page.</summary>
    Public ReadOnly Property Bounds() As Rectangle
        Get
            Return New Rectangle(moCorner, New Size(BOOK_WIDTH, LINE_HEIGHT * (1 + mcolPages.Count)))
        End Get
    End Property

    ''' <summary>Where the map shows the page's line.</summary>
    Public Function PageBounds(ByVal oPage As CPage) As Rectangle
        Return New Rectangle(moCorner.X, moCorner.Y + LINE_HEIGHT * (1 + mcolPages.IndexOf(oPage)), BOOK_WIDTH, LINE_HEIGHT)
    End Function

    ''' <summary>True when (nX, nY) is on the book; a page's line there becomes the current page.</summary>
    Public Function HitTest(ByVal nX As Integer, ByVal nY As Integer) As Boolean
        If Not Bounds.Contains(nX, nY) Then Return False
        Dim oPage As CPage = mcolPages.FirstOrDefault(Function(p) PageBounds(p).Contains(nX, nY))
        If oPage IsNot Nothing Then SelectPage(oPage)
        Return True
    End Function

    ' ---- the book as the program's settings keep it ----

    Public Sub Load()
        Dim oIni As New CIni(SettingsPath(), "INI")
        For Each oPage As CPage In mcolPages.ToList()
            oPage.Hide()
            RemoveHandler oPage.Changed, AddressOf Page_Changed
        Next
        mcolPages.Clear()
        For i As Integer = 1 To oIni.LoadData(BOOK_SECTION, "Pages", 0)
            Dim sPage As String = "Page" & i
            Dim oPage As CPage = AddPage(New CPage(oIni.LoadData(BOOK_SECTION, sPage, String.Empty)))
            For j As Integer = 1 To oIni.LoadData(BOOK_SECTION, sPage & " Charts", 0)
                Dim sChart As String = sPage & " Chart" & j
                Dim oChart As CChart = CChart.FromSettings(oIni.LoadData(BOOK_SECTION, sChart, String.Empty))
                For k As Integer = 1 To oIni.LoadData(BOOK_SECTION, sChart & " Graphs", 0)
                    oChart.AddGraphFromSettings(oIni.LoadData(BOOK_SECTION, sChart & " Graph" & k, String.Empty))
                Next
                oPage.AddChart(oChart)
            Next
        Next
        Dim nCurrent As Integer = oIni.LoadData(BOOK_SECTION, "Current Page", 0)
        oIni.Dispose()
        moCurrentPage = If(nCurrent >= 1 AndAlso nCurrent <= mcolPages.Count, mcolPages(nCurrent - 1), Nothing)
    End Sub

    Public Sub Save()
        Dim oIni As New CIni(SettingsPath(), "INI")
        oIni.DeleteSection(BOOK_SECTION)
        oIni.SaveData(BOOK_SECTION, "Pages", mcolPages.Count)
        oIni.SaveData(BOOK_SECTION, "Current Page", mcolPages.IndexOf(moCurrentPage) + 1)
        For i As Integer = 1 To mcolPages.Count
            Dim sPage As String = "Page" & i
            Dim colCharts As List(Of CChart) = mcolPages(i - 1).Charts
            oIni.SaveData(BOOK_SECTION, sPage, mcolPages(i - 1).Name)
            oIni.SaveData(BOOK_SECTION, sPage & " Charts", colCharts.Count)
            For j As Integer = 1 To colCharts.Count
                Dim sChart As String = sPage & " Chart" & j
                Dim colGraphs As List(Of IOTGraph) = colCharts(j - 1).Graphs
                oIni.SaveData(BOOK_SECTION, sChart, colCharts(j - 1).ToSettings())
                oIni.SaveData(BOOK_SECTION, sChart & " Graphs", colGraphs.Count)
                For k As Integer = 1 To colGraphs.Count
                    oIni.SaveData(BOOK_SECTION, sChart & " Graph" & k, CChart.GraphToSettings(colGraphs(k - 1)))
                Next
            Next
        Next
        oIni.Dispose()
    End Sub

End Class
