' Exposes the shared texture table and error-logging setup to COM clients through CVTControlsLib,
' whose members read and write the module-level state in modMain (gaoTexture, gsTexturePath,
' gsAppPath). InitError records the application path, derives the default texture path from it and
' passes both arguments on to modOTError.InitError. InitializeTexture is called once per style to
' fill a gaoTexture slot, and Textures then returns that slot. Every member except the TexturePath
' setter wraps its body in a Try whose Catch runs only when FilterNativeException accepts the
' exception; that Catch logs the error with the native info and leaves the result at its default.
Option Strict On
Option Explicit On
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports DravoNo
Imports VTUtility100.modUtility

''' <summary>
''' ComClass registers the class, its default interface and its event interface under the IDs held
''' in modGUIDs.
''' </summary>
<ComClass(modGUIDs.CVTControlsLibClassID, modGUIDs.CVTControlsLibInterfaceID, modGUIDs.CVTControlsLibEventID)> Public Class CVTControlsLib
    ''' <summary>
    ''' Returns the gaoTexture entry for nIndex, which is Nothing until InitializeTexture has filled
    ''' that style. Valid indices run from 0 to nMaxTexture (24); a larger or negative index raises
    ''' IndexOutOfRangeException, which reaches the caller unless the filter accepts it.
    ''' </summary>
    ReadOnly Property Textures(ByVal nIndex As Short) As CTexturedSquare
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                Textures = gaoTexture(nIndex)
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    Property TexturePath() As String
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                TexturePath = gsTexturePath
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get

        Set(ByVal Value As String)
            ' The setter throws outside any Try, so a missing file always reaches the caller and
            ' gsTexturePath keeps its previous value.
            If Not File.Exists(Value) Then Throw New FileNotFoundException("Texture file not found", Value)
            gsTexturePath = Value
        End Set
    End Property

    Sub InitError(ByVal sAppPath As String, ByVal sLogFileName As String)
        Dim sNativeInfo As String = String.Empty

        Try
            ' sAppPath is used as given, so "X" yields "X\Textures\Controls.bmp". The path is
            ' assigned directly, without the existence check the TexturePath setter makes.
            gsAppPath = sAppPath
            gsTexturePath = gsAppPath & "\Textures\Controls.bmp"

            Call modOTError.InitError(sAppPath, sLogFileName)
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

    Function ErrorOccurred() As Boolean
        Dim sNativeInfo As String = String.Empty

        Try
            ' Forwards to modOTError.ErrorOccurred and returns False if the filtered Catch handles
            ' a failure.
            ErrorOccurred = modOTError.ErrorOccurred()
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    ''' <summary>
    ''' NoInlining and NoOptimization keep this method as its own, unoptimized frame in stack
    ''' traces.
    ''' </summary>
    <MethodImpl(MethodImplOptions.NoInlining Or MethodImplOptions.NoOptimization)>
    Sub TestErrorHandling(ByVal bErrorHasBeenSolved As Boolean)
        Dim sNativeInfo As String = String.Empty

        Try
            Try
                ' Raises error -1 when bErrorHasBeenSolved is True and -2 otherwise, with TIIf
                ' choosing the number; the inner Catch takes the error, not the outer filtered
                ' handler.
                Err.Raise(TIIf(bErrorHasBeenSolved, -1, -2), "CVTControls.TestErrorHandling", "Testing error handling")
            Catch ex As Exception
            End Try
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

	''' <summary>
	''' Fills the gaoTexture slot for nStyle, creating its CTexturedSquare on first use.
	''' </summary>
	Sub InitializeTexture(ByVal nStyle As IVTControls.enuTextureID, ByVal bCaptionUsesBorder As Boolean, ByVal nBorderWidth As Integer, ByVal nBorderHeight As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal nWidth2 As Integer, ByVal nHeight2 As Integer, ByVal nOffsetX_MouseOver As Integer, ByVal nOffsetY_MouseOver As Integer, ByVal nOffsetX_Clicked As Integer, ByVal nOffsetY_Clicked As Integer, ByVal nOffsetX_State1 As Integer, ByVal nOffsetY_State1 As Integer, ByVal nOffsetX_State2 As Integer, ByVal nOffsetY_State2 As Integer, ByVal nTU1 As Integer, ByVal nTV1 As Integer, ByVal nTU2 As Integer, ByVal nTV2 As Integer, ByVal nTU3 As Integer, ByVal nTV3 As Integer, ByVal nTU4 As Integer, ByVal nTV4 As Integer)
		Dim sNativeInfo As String = String.Empty

		Try
			' Every coordinate is normalized against TEXTURESIZE (256), so pixel arguments from 0
			' to 255 map inside the 0-1 range.
			Dim nBitmapSize As Integer = TEXTURESIZE

			' An existing slot is reused and overwritten field by field. Calling again for the
			' same style replaces its values but keeps the same object that earlier Textures
			' callers hold.
			If gaoTexture(nStyle) Is Nothing Then gaoTexture(nStyle) = New CTexturedSquare

			With gaoTexture(nStyle)
				.mnBitmapSize = nBitmapSize
				.mlTransparentColor = TEXTURETRANSPARENCY

				.bCaptionUsesBorder = bCaptionUsesBorder

				.nWidth = nWidth
				.nHeight = nHeight

				.nBorderWidth = nBorderWidth
				.nBorderHeight = nBorderHeight

				.nOffsetX_MouseOver = nOffsetX_MouseOver
				.nOffsetY_MouseOver = nOffsetY_MouseOver
				.nOffsetX_Clicked = nOffsetX_Clicked
				.nOffsetY_Clicked = nOffsetY_Clicked

				.nOffsetX_Selected = nOffsetX_State1
				.nOffsetY_Selected = nOffsetY_State1
				.nOffsetX_Checked = nOffsetX_State1
				.nOffsetY_Checked = nOffsetY_State1
				.nOffsetX_Grayed = nOffsetX_State2
				.nOffsetY_Grayed = nOffsetY_State2

				' The border, size and second-size arguments are also copied into the horizontal
				' and vertical strip fields, so both strip layouts share the same pixel sizes.
				.nPXWidthArrow = nBorderWidth
				.nPXHeight = nBorderHeight
				.nPXWidthBand = nWidth
				.nPXWidthSlider = nWidth2

				.nOffsetX_LeftRightClicked = nOffsetX_Clicked
				.nOffsetY_LeftRightClicked = nOffsetY_Clicked

				.nPXWidth = nBorderWidth
				.nPXHeightArrow = nBorderHeight
				.nPXHeightBand = nHeight
				.nPXHeightSlider = nHeight2

				.nOffsetX_TopBottomClicked = nOffsetX_Clicked
				.nOffsetY_TopBottomClicked = nOffsetY_Clicked

				' Integer plus 0.5F is Single, so the division is floating point and targets the
				' texel centre; for example, nTV2 = 128 gives 128.5 / 256 = 0.501953125.
				.mfTU1 = (nTU1 + 0.5F) / nBitmapSize
				.mfTV1 = (nTV1 + 0.5F) / nBitmapSize
				.mfTU2 = (nTU2 + 0.5F) / nBitmapSize
				.mfTV2 = (nTV2 + 0.5F) / nBitmapSize
				.mfTU3 = (nTU3 + 0.5F) / nBitmapSize
				.mfTV3 = (nTV3 + 0.5F) / nBitmapSize
				.mfTU4 = (nTU4 + 0.5F) / nBitmapSize
				.mfTV4 = (nTV4 + 0.5F) / nBitmapSize
			End With
		Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub
End Class
