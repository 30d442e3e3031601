' Shows the calculation and plotting inherited from CMeasureNetPercent under the display name
' "Trend"; only the name and parameter 0 are overridden. The bar count is kept in mnNumBars and
' copied into the base class's Parameter(0), so the inherited code sees the same value this class
' stores.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DravoNo

<ComClass(CMeasureTrend.ClassId, CMeasureTrend.InterfaceId)> _
Public Class CMeasureTrend
    Inherits CMeasureNetPercent

    'local variable(s) to hold property value(s)
    Private mnNumBars As Integer

    Public Overrides ReadOnly Property DisplayName() As String
        Get
            '*****
            'Returns the name displayed to the user
            '*****
            Dim sNATIVESTACK As String = String.Empty

            Try

                DisplayName = TL("Trend")

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNATIVESTACK)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATIVESTACK, False)
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Index 0 reads mnNumBars. Any other index reads 0 and is ignored on assignment, so this
    ''' property never passes other indexes to the base class.
    ''' </summary>
    Public Overrides Property Parameter(ByVal nParameter As Short) As Single
        Get

            Dim sNATIVESTACK As String = String.Empty

            Try

                Select Case nParameter
                    Case 0
                        Parameter = mnNumBars
                End Select

            Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNATIVESTACK)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNATIVESTACK, False)
            End Try

        End Get
        Set(ByVal fValue As Single)

            Select Case nParameter
                Case 0
                    ' The Single is rounded to an Integer with halves going to the even neighbor
                    ' (2.5 becomes 2), and the base receives that rounded count rather than
                    ' fValue.
                    mnNumBars = fValue
                    MyBase.Parameter(0) = CSng(mnNumBars)
            End Select

        End Set
    End Property

    Friend Const ClassId As String = "CA5E5113-93DD-4CDE-A4AC-395C417D2B3D"
    Friend Const InterfaceId As String = "D8001B92-28F6-4FAF-A4B9-3AE7FC9C19D4"

End Class
