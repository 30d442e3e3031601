' Formats display text. TL passes the text through TranslateString, which currently returns it
' unchanged, then turns literal \n and \t into a newline and a tab and fills %1, %2 and so on with
' the arguments. Failures are logged with native stack details.
Option Compare Text

Imports DAO

Public Module modLocalize

    Public Function TL(ByVal sFormat As String, ParamArray asArguments() As Object) As String

        Dim stack As String = ""

        Try
            '2014.06.02 moved translation to the start to parse out special sequence for orders first
            sFormat = TranslateString(sFormat)
            sFormat = Replace(sFormat, "\n", vbNewLine)
            sFormat = Replace(sFormat, "\t", vbTab)

            ' Going from the last argument down makes %10 get replaced before %1. Otherwise, with
            ' ten arguments, %1 would consume the start of "%10" and leave the first argument
            ' followed by a stray "0".
            For i As Integer = UBound(asArguments) To 0 Step -1
                If asArguments(i) Is Nothing Then
                    sFormat = Replace(sFormat, "%" & i + 1, "(nothing)", 1, -1, CompareMethod.Binary)
                Else
                    sFormat = Replace(sFormat, "%" & i + 1, asArguments(i).ToString, 1, -1, CompareMethod.Binary)
                End If
            Next

            ' If an exception is caught, this line is skipped and TL returns Nothing.
            TL = sFormat

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), _
            stack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & stack, False)
        End Try

    End Function

    Private Function TranslateString(ByVal sFormat As String) As String
        TranslateString = sFormat
    End Function


    Public Sub InitializeLocalization(ByVal sPath As String, ByVal sADOCNS As String)

        Dim stack As String = ""

        Try

        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), _
            stack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & _
                "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & stack, False)
        End Try

    End Sub

End Module
