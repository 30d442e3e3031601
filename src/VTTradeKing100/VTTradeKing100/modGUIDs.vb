' Defines the assembly's identifying GUID as a string constant.
Namespace VTTradeKing100
Friend Module modGUIDs

    Friend Const ASSEMBLY_GUID As String = "6DE4D7AA-6B23-4692-AAF6-9B10D1FB794F" '  TradeKing Brokerage Library

End Module
End Namespace
