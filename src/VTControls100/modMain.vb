' Holds the Win32 class-style imports and the texture state that CVTControlsLib and every
' CTexturedSquare share.
Option Strict On
Option Explicit On

Imports DravoNo
Imports VTUtility100.modUtility

Module modMain
    Public Const GCL_STYLE As Integer = -26
    Public Const CS_DBLCLKS As Integer = 8
    Public Const MK_SHIFT As Integer = 4

    ''' <summary>
    ''' With GCL_STYLE (-26), these ANSI calls read or write a window class's style bits, where
    ''' CS_DBLCLKS (8) enables double-click messages.
    ''' </summary>
    Declare Function GetClassLong Lib "user32" Alias "GetClassLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
    Declare Function SetClassLong Lib "user32" Alias "SetClassLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal wNewWord As Integer) As Integer
    Public Const TEXTURESIZE As Short = 256
    Public Const TEXTURETRANSPARENCY As Integer = &HFFFF00FF

    Public gaoTexture(IVTControls.enuTextureID.nMaxTexture) As CTexturedSquare

    Public gsTexturePath As String
    Public gsAppPath As String
End Module
