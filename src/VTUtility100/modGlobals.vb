' Public module fields give the whole program one shared instance of each object.
Option Strict Off
Option Explicit On

Imports DravoNo
Imports C1.Win.C1TrueDBGrid
Imports RobustIni.Ini

Public Module modGlobals

    Public goProfile As CProfile

    Public goDBConfig As CDBInterface
    Public goSymbols As CSymbolMaster

    ''' <summary>
    ''' Collection items are untyped Object, so uses depend on late binding under Option Strict Off.
    ''' </summary>
    Public goUtilityFilters As Collection

End Module
