Option Strict On
Option Explicit On

''' <summary>
''' The pattern manager that modMain.goPatternMgr holds: it creates the patterns of the pattern
''' libraries by their ProgIDs (library namespace and class, through the host's
''' DravoNo.modMain.gdelCreatePlottable) into gcolPatterns on first use, and finds them on a series.
''' </summary>
Public Class CPatternManager

    ''' <summary>The patterns of the libraries in the build.</summary>
    Private Shared ReadOnly masPatternProgIds() As String = {PATTERNS3_NAMESPACE & ".CPatternGap3"}

    ''' <summary>The patterns that end on a record from nStartRec to nEndRec of oDP, each with the date of its record.</summary>
    Public Function FindPatterns(ByVal oDP As DravoNo.CNSDPBase, ByVal nStartRec As Integer, ByVal nEndRec As Integer) As DravoNo.TypePatternInfo()
        Dim colFound As New List(Of DravoNo.TypePatternInfo)

        For Each oPattern As DravoNo.CPatternBase In Patterns().Values
            For Each tResult As DravoNo.CPatternBase.TypePatternResult In oPattern.FindPatterns(oDP, nStartRec, nEndRec)
                colFound.Add(tResult.tPattern)
            Next
        Next
        Return colFound.ToArray()
    End Function

    ''' <summary>
    ''' The patterns that FindPatterns looks for, one for each pattern of the libraries; a pattern's
    ''' name is its short name too, and the patterns it finds are named after it ("Gap" finds "Gap Up").
    ''' </summary>
    Public Function GetEnabledPatternInfo() As CPatternSettings()
        Dim colSettings As New List(Of CPatternSettings)
        For Each oPattern As DravoNo.CPatternBase In Patterns().Values
            colSettings.Add(New CPatternSettings(New CPatternInfo(oPattern.Name, oPattern.Name), True))
        Next
        Return colSettings.ToArray()
    End Function

    ''' <summary>gcolPatterns, created on first use; a pattern that cannot be created is logged and left out.</summary>
    Private Function Patterns() As SortedList
        SyncLock masPatternProgIds
            If gcolPatterns Is Nothing Then
                gcolPatterns = New SortedList(StringComparer.OrdinalIgnoreCase)
                For Each sProgId As String In masPatternProgIds
                    Try
                        Dim oPattern As DravoNo.CPatternBase = CType(DravoNo.modMain.gdelCreatePlottable(sProgId), DravoNo.CPatternBase)
                        If oPattern IsNot Nothing Then gcolPatterns.Add(sProgId, oPattern)
                    Catch ex As Exception
                        DravoNo.modOTError.LogException(ex, False)
                    End Try
                Next
            End If
            Return gcolPatterns
        End SyncLock
    End Function

End Class
