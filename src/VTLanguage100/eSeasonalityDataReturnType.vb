Option Strict On
Option Explicit On

''' <summary>What a seasonality plug-in returns (its fourth parameter): the summary series.</summary>
Public Enum eSeasonalityDataReturnType
    summary = 0
End Enum
