' Declares user32 functions for reading system metrics and for getting or setting window long
' values and parents, with their index constants. The SM_ values are GetSystemMetrics indices, and
' GWW_HWNDPARENT is a window-long index; handles and values are passed as 32-bit Integer.
Option Strict Off
Option Explicit On
Public Module modDLL
	
	' GetSystemMetrics
	Public Const SM_CXVSCROLL As Integer = 2
	Public Const SM_CYHSCROLL As Integer = 3
	Public Const SM_CXDLGFRAME As Integer = 7
	Public Const SM_CYDLGFRAME As Integer = 8
	Public Const SM_CYCAPTION As Integer = 4
	''' <summary>
	''' Equals SM_CYDLGFRAME because Windows treats the fixed frame and the dialog frame as the same
	''' metric.
	''' </summary>
	Public Const SM_CYFIXEDFRAME As Integer = 8
	Public Const SM_CXBORDER As Integer = 5
	Public Const SM_CYBORDER As Integer = 6
	Public Const SM_CYMENU As Integer = 15
	Public Const SM_CXFRAME As Integer = 32
    Public Const SM_CYFRAME As Integer = 33

    Public Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal wNewWord As Integer) As Integer
    Public Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
    Public Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    Public Declare Function GetSystemMetrics Lib "user32" (ByVal nIndex As Integer) As Integer

    'declaring API calls
    Public Const GWW_HWNDPARENT As Integer = (-8)

End Module
