Option Strict Off
Option Explicit On

''' <summary>
''' The symbol-type, profile and library constants that CSecurity compares with. Where DravoNo's
''' enuSymbolType, enuProfileType and enuProfileMode have the member meant, the constant has its
''' value; the kinds those enums lack get values outside them, so they never match a real one.
''' </summary>
Friend Module modDeclares

	Friend Const DTW_SYMBOL_STOCK As Integer = DravoNo.enuSymbolType.enuSymbolTypeStock
	Friend Const DTW_SYMBOL_INDEX As Integer = DravoNo.enuSymbolType.enuSymbolTypeIndex
	Friend Const DTW_SYMBOL_FUND As Integer = DravoNo.enuSymbolType.enuSymbolTypeFund
	Friend Const DTW_SYMBOL_FUTURE As Integer = DravoNo.enuSymbolType.enuSymbolTypeFuture
	Friend Const DTW_SYMBOL_OPTION As Integer = DravoNo.enuSymbolType.enuSymbolTypeOption
	Friend Const DTW_SYMBOL_CURRENCY As Integer = DravoNo.enuSymbolType.enuSymbolTypeForex
	Friend Const DTW_SYMBOL_SPREAD As Integer = DravoNo.enuSymbolType.enuSymbolTypeStockSpread
	Friend Const DTW_SYMBOL_COMMODITY As Integer = DravoNo.enuSymbolType.enuSymbolTypeCommodity
	Friend Const DTW_SYMBOL_ECONOMIC As Integer = 101
	Friend Const DTW_SYMBOL_EVENT As Integer = 102
	Friend Const DTW_SYMBOL_BOND As Integer = 103
	Friend Const DTW_SYMBOL_FUNDINDEX As Integer = 104
	Friend Const DTW_SYMBOL_MUTUALFUND As Integer = 105
	Friend Const DTW_SYMBOL_SECTOR As Integer = 106
	Friend Const DTW_SYMBOL_CERTIFICATEOFDEPOSIT As Integer = 107

	Friend Const DP_PRO_FUTURES As Integer = DravoNo.enuProfileType.enuFutures

	Friend Const DP_PROFILE_LOADHISTORY As Integer = DravoNo.enuProfileMode.enuEOD
	Friend Const DP_PROFILE_LOADREALTIME As Integer = DravoNo.enuProfileMode.enuRT
	Friend Const DP_PROFILE_SAVEREALTIME As Integer = 3

	''' <summary>
	''' Library IDs, from the range CSecurity.Initialize asks about; the NSP ones are the IDs whose
	''' check also re-asks the NSP product (215, 220, 225, 230).
	''' </summary>
	Friend Const DTW_LIBRARY_ARM2 As Integer = 200
	Friend Const DTW_LIBRARY_ARM3 As Integer = 201
	Friend Const DTW_LIBRARY_NSP31 As Integer = 215
	Friend Const DTW_LIBRARY_NSP33 As Integer = 220
	Friend Const DTW_LIBRARY_NSP35 As Integer = 225
	Friend Const DTW_LIBRARY_NSP41 As Integer = 230

End Module
