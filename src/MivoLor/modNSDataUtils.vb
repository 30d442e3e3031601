Option Strict On
Option Explicit On

Imports DravoNo

''' <summary>
''' Small helpers that the library's classes share: the program's country, numbers written for
''' SQL, timing traces, option expirations and vendor symbols.
''' </summary>
Friend Module modNSDataUtils

    ''' <summary>
    ''' The country whose symbols the program works with: the program INI's [NSData] Country, else
    ''' "US" (the databases that are always installed and entitled).
    ''' </summary>
    Friend Function GlobalCountry() As String
        If VTUtility100.modUtilityMain.goGlobals IsNot Nothing AndAlso VTUtility100.modUtilityMain.goGlobals.goIni IsNot Nothing Then
            Return VTUtility100.modUtilityMain.goGlobals.goIni.LoadString("NSData", "Country", "US")
        End If
        Return "US"
    End Function

    ''' <summary>A number as SQL reads it: "." as the decimal point whatever the user's culture.</summary>
    Friend Function NumericToUS(ByVal dValue As Double) As String
        Return dValue.ToString(Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Traces sMessage with the milliseconds since nStartTicks (DateTime ticks).</summary>
    Friend Sub TraceTiming(ByVal nStartTicks As Long, ByVal sMessage As String)
        Trace.WriteLine(sMessage & ((Now.Ticks - nStartTicks) \ TimeSpan.TicksPerMillisecond).ToString & " ms", PROJECT_NAME_SHORT)
    End Sub

    ''' <summary>
    ''' The kind of an option by its expiration: regular on the third Friday of the month (or the
    ''' Saturday after it), quarterly on the last weekday of March, June, September or December,
    ''' weekly on any other day.
    ''' </summary>
    Friend Function DetermineOptionType(ByVal dExpiration As Date) As enuOptionType
        Dim dThirdFriday As New Date(dExpiration.Year, dExpiration.Month, 1)
        While dThirdFriday.DayOfWeek <> DayOfWeek.Friday
            dThirdFriday = dThirdFriday.AddDays(1)
        End While
        dThirdFriday = dThirdFriday.AddDays(14)
        If dExpiration.Date = dThirdFriday OrElse dExpiration.Date = dThirdFriday.AddDays(1) Then Return enuOptionType.enuRegular
        If dExpiration.Month Mod 3 = 0 Then
            Dim dLastWeekday As New Date(dExpiration.Year, dExpiration.Month, Date.DaysInMonth(dExpiration.Year, dExpiration.Month))
            While dLastWeekday.DayOfWeek = DayOfWeek.Saturday OrElse dLastWeekday.DayOfWeek = DayOfWeek.Sunday
                dLastWeekday = dLastWeekday.AddDays(-1)
            End While
            If dExpiration.Date = dLastWeekday Then Return enuOptionType.enuQuarterly
        End If
        Return enuOptionType.enuWeekly
    End Function

    ''' <summary>
    ''' The data vendor's name of a symbol (goOmniDataDownload.VendorSymbol of the symbol and
    ''' exchange); sDefaultSymbol when no vendor is set or the vendor has no name for it.
    ''' </summary>
    Friend Function VendorSymbol(ByVal sOTSymbol As String, ByVal sOTExchange As String, ByVal sDefaultSymbol As String, ByVal nSymbolType As enuSymbolType) As String
        Dim oVendor As IOmniDataDownload = VTUtility100.modUtilityMain.goOmniDataDownload
        If oVendor Is Nothing Then Return sDefaultSymbol
        Dim sVendorSymbol As String = oVendor.VendorSymbol(sOTSymbol, sOTExchange, nSymbolType)
        Return If(String.IsNullOrEmpty(sVendorSymbol), sDefaultSymbol, sVendorSymbol)
    End Function

End Module
