' Defines public string constants that name each product library, so code can refer to a library
' name by constant instead of by literal. Every value ends in the suffix 100. Because these are
' Const, their values are compiled into each consuming assembly, so changing one here also
' requires rebuilding those assemblies.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.CompilerServices.RuntimeHelpers
Imports VTLanguage100.CLanguageLib
Imports DravoNo.CBaseLib

''' <summary>
''' CLSCompliant(False) exempts this module from CLS-compliance checks.
''' </summary>
<CLSCompliant(False)> _
Public Module _modConstants
    ' Because this module is in language lib, all the constants are itentified by their
    ' respective product.  This is done to avoid the risky business of renaming
    ' things in indicator libs.  However, when updating other code, please do your best
    ' to use the new naming convention.

    Public Const gsIndicatorLib As String = "VTIndi100"
    Public Const gsGMMA As String = "VTGMMA100"
    Public Const gsPRING As String = "VTPring100"
    Public Const gsTrendBreak As String = "VTTrendBreak100"
    Public Const gsFVE As String = "VTFVE100"
    Public Const gsDarvas As String = "VTDBox100"
    ''' <summary>
    ''' Unlike the other values, this one has no VT prefix.
    ''' </summary>
    Public Const gsTradability As String = "TradabilityIndex100"
    Public Const gsVolumeSys As String = "VTVolumeSystems100"
    Public Const gsARMSupport As String = "VTARMSupport100"
    Public Const gsWoodiesCCI As String = "VTWoodiesCCI100"
    Public Const gsCamPivot As String = "VTCamPivot100"
    Public Const gsTURTLE As String = "VTTurtle100"

    Public Const gsWaveTrader As String = "VTWaveTrader100"
    Public Const gsSeasonalityModule As String = "VTSeasonalityModule100"
    Public Const gsSeasonalityModuleTwo As String = "VTSeasonalityModuleTwo100"
    Public Const gsHurstCycleTrader As String = "VTHurstCycleTrader100"
    ''' <summary>
    ''' The constant name and its value differ here: look this library up by its value
    ''' VTMoneyZone100, not by the name gsMarketProfile.
    ''' </summary>
    Public Const gsMarketProfile As String = "VTMoneyZone100"
    Public Const gsMoneyZoneTwo As String = "VTMoneyZoneTwo100"
    Public Const gsVolumeSystemsTwo As String = "VTVolumeSystemsTwo100"
    Public Const gsGuppyTwo As String = "VTGuppyTwo100"
    Public Const gsPairTrader As String = "VTPairTrader100"
    Public Const gsDynamicTarget As String = "VTDynamicTarget100"
    ''' <summary>
    ''' Likewise, the value VTProfitBands100 does not match the constant's name.
    ''' </summary>
    Public Const gsVWAP As String = "VTProfitBands100"
    Public Const gsOptionModuleTwo As String = "VTOptionSupportTwo100"
    Public Const gsAdvancedCycleTrader As String = "VTAdvancedCycleTrader100"
    Public Const gsTopGunTraining As String = "VTTopGunTraining100"
    ''' <summary>
    ''' The value holds 101 from the product part, followed by the usual 100 suffix.
    ''' </summary>
    Public Const gsOTUPatterns101 As String = "VTOTUPatterns101100"
    Public Const gsGapTrader As String = "VTGapTrader100"
    Public Const gsIntrinsicTrend As String = "VTIntrinsicTrend100"
    Public Const gsIchiCloud As String = "VTIchiCloud100"
    Public Const gsSnapAnalyzer As String = "VTSnapAnalyzer100"
    Public Const gsAdvancedCycleTraderTwo As String = "VTAdvancedCycleTraderTwo100"
    Public Const gsRS1 As String = "VTRS1100"
    Public Const gsSecretSauce As String = "VTSecretSauce100"
    Public Const gsFibonacciTrader As String = "VTFibonacciTrader100"
    Public Const gsMoneyZoneThree As String = "VTMoneyZoneThree100"
    Public Const gsTradeScope As String = "VTTradeScope100"

End Module
