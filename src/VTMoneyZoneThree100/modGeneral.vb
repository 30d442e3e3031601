' Declares a Public text file name constant that code outside this assembly can read.
Option Explicit On

Module modGeneral
	Public Const VBTRACETXTFILE As String = "MoneyZone3.txt"

End Module
