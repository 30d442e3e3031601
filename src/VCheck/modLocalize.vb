Option Compare Text

Public Module modLocalize
    '--- Form translation and language functionality ----

    Public Function TL(ByVal sFormat As String, ByVal ParamArray asArguments() As Object) As String
        'Format string using numbered parameters (%1, %2, etc. -- must have % sign)
        '
        'This calls TranslateString, so the passed-in string may be the name
        'of a string resource (if using proper conversion style)
        Dim sNativeInfo As String = String.Empty

        Try
            sFormat = TranslateString(sFormat)

            ' Escape markers are expanded before arguments go in, so a \n inside an argument stays
            ' as typed.
            sFormat = Replace(sFormat, "\n", vbCrLf)
            sFormat = Replace(sFormat, "\t", vbTab)

            Dim i As Integer
            ' Counts down so %10 is replaced before %1. Counting up, %1 would match the start of
            ' %10 and leave the first argument followed by 0. With no arguments UBound is -1 and
            ' the loop is skipped.
            For i = UBound(asArguments) To 0 Step -1
                ' A Nothing argument shows as (nothing) instead of failing on ToString.
                If asArguments(i) Is Nothing Then
                    sFormat = Replace(sFormat, "%" & CStr(i + 1), "(nothing)", , , CompareMethod.Binary)
                Else
                    sFormat = Replace(sFormat, "%" & CStr(i + 1), asArguments(i).ToString(), , , CompareMethod.Binary)
                End If
            Next i

            TL = sFormat
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

    Private Function TranslateString(ByVal sFormat As String) As String
        'for now we just simply return the original string
        TranslateString = sFormat

    End Function

    Public Sub InitializeLocalization(ByVal sPath As String, ByVal sADOCNS As String)
        Dim sNativeInfo As String = String.Empty

        Try
        Catch ex As Exception When FilterNativeException(DravoNo.modOTError.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Sub

End Module
