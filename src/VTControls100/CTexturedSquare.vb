' Holds the sizing, state-offset and texture-coordinate data for one control texture style.
' CVTControlsLib.InitializeTexture fills every field, and controls read them back afterwards. The
' Friend fields (bitmap size, transparency color and the four TU/TV pairs) can only be set inside
' this assembly; callers outside it read them through read-only properties. The Public fields can
' be written by anyone. Each property getter copies its field inside a Try whose Catch runs only
' when FilterNativeException accepts the exception; LogError then gets the managed stack plus
' sNativeInfo, and the getter returns its type's default (0) because nothing was assigned.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DravoNo.modOTError

Public Class CTexturedSquare
	''' <summary>
	''' Set from TEXTURETRANSPARENCY by InitializeTexture; no property in this class exposes it.
	''' </summary>
	Friend mlTransparentColor As Integer

	''' <summary>
	''' Edge length in pixels of the square texture bitmap (TEXTURESIZE, 256); the TU/TV values
	''' below were divided by it, so multiplying them back gives pixel positions.
	''' </summary>
	Friend mnBitmapSize As Integer

	' Texture coordinates
	Friend mfTU1 As Single
	''' <summary>
	''' Each stored value is (pixel + 0.5) / mnBitmapSize, a 0-1 coordinate at a texel centre; for
	''' example, pixel 10 becomes 10.5 / 256 = 0.041015625.
	''' </summary>
	Friend mfTV1 As Single
	Friend mfTU2 As Single
	Friend mfTV2 As Single
	Friend mfTU3 As Single
	Friend mfTV3 As Single
	Friend mfTU4 As Single
	Friend mfTV4 As Single

    ''' <summary>
    ''' Returns mnBitmapSize. If the filtered Catch handles a failure, the result is 0; an exception
    ''' the filter rejects propagates to the caller.
    ''' </summary>
    ReadOnly Property nBitmapSize() As Integer
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                nBitmapSize = mnBitmapSize
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Getters fTU1 through fTV4 follow the same pattern and return the normalized coordinates
    ''' computed in InitializeTexture; they read 0 until that method has run for this style.
    ''' </summary>
    ReadOnly Property fTU1() As Single
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                fTU1 = mfTU1
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ReadOnly Property fTV1() As Single
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                fTV1 = mfTV1
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ReadOnly Property fTU2() As Single
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                fTU2 = mfTU2
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ReadOnly Property fTV2() As Single
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                fTV2 = mfTV2
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ReadOnly Property fTU3() As Single
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                fTU3 = mfTU3
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ReadOnly Property fTV3() As Single
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                fTV3 = mfTV3
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ReadOnly Property fTU4() As Single
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                fTU4 = mfTU4
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ReadOnly Property fTV4() As Single
        Get
            Dim sNativeInfo As String = String.Empty

            Try
                fTV4 = mfTV4
            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' InitializeTexture copies nWidth and nHeight straight from its arguments, unchanged.
    ''' </summary>
    Public nWidth As Integer
    Public nHeight As Integer

    ''' <summary>
    ''' The border settings and the mouse-over and clicked offsets come directly from
    ''' InitializeTexture's arguments of the same names.
    ''' </summary>
    Public bCaptionUsesBorder As Boolean
    Public nBorderWidth As Integer
    Public nBorderHeight As Integer
    Public nOffsetX_Clicked As Integer
    Public nOffsetY_Clicked As Integer
    Public nOffsetX_MouseOver As Integer
    Public nOffsetY_MouseOver As Integer

    ''' <summary>
    ''' Horizontal strip layout: InitializeTexture reuses nBorderHeight as nPXHeight, nBorderWidth
    ''' as the arrow width, nWidth as the band width and nWidth2 as the slider width, and copies the
    ''' clicked offsets into the LeftRight pair.
    ''' </summary>
    Public nPXHeight As Integer
    Public nPXWidthArrow As Single
    Public nPXWidthBand As Single
    Public nPXWidthSlider As Single
    Public nOffsetX_LeftRightClicked As Integer
    Public nOffsetY_LeftRightClicked As Integer

    ''' <summary>
    ''' The vertical strip layout mirrors that: nBorderWidth becomes nPXWidth, nBorderHeight the
    ''' arrow height, nHeight the band height and nHeight2 the slider height, with the clicked
    ''' offsets copied into the TopBottom pair.
    ''' </summary>
    Public nPXWidth As Integer
    Public nPXHeightArrow As Single
    Public nPXHeightBand As Single
    Public nPXHeightSlider As Single
    Public nOffsetX_TopBottomClicked As Integer
    Public nOffsetY_TopBottomClicked As Integer

    ''' <summary>
    ''' Selected and Checked both receive the State1 offsets, so they always match after
    ''' InitializeTexture; Grayed receives State2.
    ''' </summary>
    Public nOffsetX_Selected As Integer
    Public nOffsetY_Selected As Integer
    Public nOffsetX_Checked As Integer
    Public nOffsetY_Checked As Integer
    Public nOffsetX_Grayed As Integer
    Public nOffsetY_Grayed As Integer
End Class
