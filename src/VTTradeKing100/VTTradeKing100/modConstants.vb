' Holds one shared, read-only en-US CultureInfo instance for the project's code.
Imports System.Globalization

Namespace VTTradeKing100
Friend Module modConstants

    Friend ReadOnly goUSCulture As CultureInfo = New CultureInfo("en-US")

End Module
End Namespace
