' Window hosting the profit curves control for a set of positions on one data series, with the
' title naming that series' symbol.
Option Strict On
Option Explicit On

Imports System.Runtime.InteropServices
Imports DravoNo
Imports VTIndicators100
Imports VTVBA100
Public Class frmProfitCurves

   Public Sub Initialize(ByVal oDP As COTDPBase, ByVal nCurrentRec As Integer, ByVal colPositions As List(Of CPositionInfo), ByVal fCommissionsPerContract As Single, ByVal fIVMultiplier As Single, _
                         ByVal fLossLevel As Single, ByVal fProfitLevel As Single, ByVal dMultiplierDate As Date)

      Dim sOTMsgs As String = String.Empty

      Try

         ' Forwards every argument unchanged and adds True for two of the control's own flags.
         ctlProfitCurves1.Initialize(oDP, nCurrentRec, colPositions, True, fCommissionsPerContract, fIVMultiplier, fLossLevel, fProfitLevel, True, dMultiplierDate)
         Me.Text = TL("Expiration Graph: " & oDP.Symbol)

      Catch ex As Exception When modOTError.FilterNativeException(DravoNo.modOTError.GetExceptionPointers, sOTMsgs)
         LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sOTMsgs, False)
      End Try
   End Sub

   Protected Overrides Sub TranslateForm()
      ' Sets only the generic title, while Initialize writes one that includes the symbol, so
      ' whichever of the two runs last decides the caption.
      Me.Text = TL("Expiration Graph")
   End Sub

End Class
