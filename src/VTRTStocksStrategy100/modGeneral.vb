''' <summary>
''' Supplies a fixed text file name as a constant; the Friend module limits it to this assembly.
''' </summary>
Friend Module modGeneral

    Public Const VBTRACETXTFILE As String = "RTStocksStrategy.txt"

End Module
