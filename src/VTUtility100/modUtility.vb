''' <summary>
''' General helpers of the library and the results databases that the host opens.
''' </summary>
Public Module modUtility

    ''' <summary>Results database of the analysis; Nothing until the host assigns it.</summary>
    <CLSCompliant(False)> Public moDBResults As dao.Database
    ''' <summary>Results database of the DSS analysis; Nothing until the host assigns it.</summary>
    <CLSCompliant(False)> Public moDBResultsDSS As dao.Database

    ''' <summary>Typed IIf: oTrue when bCondition is True, else oFalse (both are evaluated by the caller).</summary>
    Public Function TIIf(Of T)(ByVal bCondition As Boolean, ByVal oTrue As T, ByVal oFalse As T) As T
        If bCondition Then Return oTrue
        Return oFalse
    End Function

End Module
