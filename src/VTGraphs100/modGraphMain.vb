' Provides graph-wide constants and helpers that load the alert texture once and convert between
' dates and time-bar offsets by delegating to the data provider.
Option Strict On
Option Explicit On

Imports DravoNo
Imports DravoNo.modOTError
Imports VTUtility100.modAppUtils

Public Module modGraphMain

  Friend Const PROJECT_NAME As String = "Graph Library"
  Public Const BOX_DIM As Short = 3

  Public Const SELECTEDCOLOR As Integer = -192

  Public Const BITMAPPATH As String = "\Textures\AlertGraph.bmp"
  Public Const BITMAPSIZE As Short = 32

  Public Sub Main()
    Dim sStackTrace As String = String.Empty
    Try
    Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sStackTrace)
      modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sStackTrace, True)
    End Try
  End Sub

  Public Sub InitTexture(ByVal oPicture As DravoNo.IOTPicture, ByRef lTexture As Integer)
    ' A value of -1 marks that no texture exists yet, so the bitmap loads at most once and the
    ' handle is returned through ByRef lTexture.
    If lTexture = -1 Then
      ' Magenta is &H00FF00FF in OLE (BGR) order, and the Or sets the top byte, giving &HFFFF00FF,
      ' which is -65281 as an Integer.
      lTexture = oPicture.LoadTexture(AppPath() & BITMAPPATH, BITMAPSIZE, System.Drawing.ColorTranslator.ToOle(System.Drawing.Color.Magenta) Or &HFF000000)
    End If
  End Sub

  Friend Function ConvertTBOToDate(ByVal fTBO As Single, ByVal oDp As DravoNo.IOTDP, ByVal bShowAcrossTimeframes As Boolean, ByVal nPeriodInSettings As DravoNo.enuPeriodicity, ByVal nCompressionInSettings As Short) As Date
    ' CInt rounds half to even, so a TBO of 2.5 becomes 2, and the conversion uses the provider's
    ' own Periodicity and Compression.
    ConvertTBOToDate = oDp.ConvertTBOToDate(CInt(fTBO), oDp.Periodicity, oDp.Compression)
  End Function

  Friend Function ConvertDateToTBO(ByVal dDate As Date, ByVal oDp As DravoNo.IOTDP, ByVal bShowAcrossTimeframes As Boolean, ByVal nPeriodInSettings As Integer, ByVal nCompressionInSettings As Short) As Single
    ConvertDateToTBO = oDp.ConvertDateToTBO(dDate, oDp.Periodicity, oDp.Compression)
  End Function

End Module
