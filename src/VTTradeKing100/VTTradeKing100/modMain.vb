' Supplies the project's name constants in a long and a short form.
Imports DravoNo

Namespace VTTradeKing100
Friend Module modMain

    Friend Const PROJECT_NAME As String = "TradeKing Brokerage Library"
    Friend Const PROJECT_NAME_SHORT As String = "TradeKing"

End Module
End Namespace
