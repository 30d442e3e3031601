Imports VTVotingEngine100
Imports Xunit

' The licence check stays in force: nothing in the program marks a descriptor authorized.
Public Class CSecurityTests

    Private Shared Function AuthorizedQueries(ByVal oSecurity As CSecurity) As Dictionary(Of String, Boolean)
        Dim dicAnswers As New Dictionary(Of String, Boolean)
        For Each mi In GetType(CSecurity).GetMethods()
            If mi.ReturnType Is GetType(Boolean) AndAlso mi.GetParameters().Length = 0 AndAlso _
               (mi.Name.StartsWith("Authorized") OrElse mi.Name = "OTXpress") Then
                dicAnswers.Add(mi.Name, CBool(mi.Invoke(oSecurity, Nothing)))
            End If
        Next
        Return dicAnswers
    End Function

    <Fact>
    Public Sub WithNoHandlerEveryProductIsRefused()
        Dim oSecurity As New CSecurity
        oSecurity.Initialize()

        Dim dicAnswers = AuthorizedQueries(oSecurity)
        Assert.True(dicAnswers.Count > 50)
        Assert.DoesNotContain(True, dicAnswers.Values)
        Assert.False(oSecurity.AuthorizedARM2(DravoNo.enuSymbolType.enuSymbolTypeStock))
        Assert.False(oSecurity.AuthorizedProfile(DravoNo.enuProfileType.enuFutures, DravoNo.enuProfileMode.enuEOD))
        Assert.False(oSecurity.AuthorizedProfile(DravoNo.enuProfileType.enuStocks, DravoNo.enuProfileMode.enuRT))
        Assert.False(oSecurity.AuthorizedSystem(230))
        ' Only IDs up to 259 are asked about; a later one fails as written.
        Assert.Throws(Of IndexOutOfRangeException)(Function() oSecurity.AuthorizedSystem(300))
    End Sub

    Private mcolKeys As New List(Of Byte())
    Private mnSystems As Integer

    Private Sub RefuseRT(ByRef abKey() As Byte, ByVal oDescriptor As VTUtility100.CSecurityDescriptor)
        Assert.NotNull(oDescriptor)
        mcolKeys.Add(CType(abKey.Clone(), Byte()))
    End Sub

    Private Sub RefuseSystem(ByRef abKey() As Byte, ByVal nLibraryID As Integer, ByVal oDescriptor As VTUtility100.CSecurityDescriptor)
        Assert.NotNull(oDescriptor)
        mcolKeys.Add(CType(abKey.Clone(), Byte()))
        mnSystems += 1
    End Sub

    <Fact>
    Public Sub AHandlersRefusalKeepsItRefused()
        Dim oSecurity As New CSecurity
        AddHandler oSecurity.AuthorizeRT, AddressOf RefuseRT
        AddHandler oSecurity.AuthorizeOptionsModule, AddressOf RefuseRT
        AddHandler oSecurity.AuthorizeSystem, AddressOf RefuseSystem

        oSecurity.Initialize()

        ' Libraries 200-215 and 217-259, then RT and the options module, each with its own key.
        Assert.Equal(59, mnSystems)
        Assert.Equal(61, mcolKeys.Count)
        Assert.All(mcolKeys, Sub(abKey) Assert.Equal(128, abKey.Length))
        Assert.Equal(61, mcolKeys.Select(Function(abKey) Convert.ToBase64String(abKey)).Distinct().Count())
        Assert.False(oSecurity.AuthorizedRT())
        Assert.False(oSecurity.AuthorizedOptionsModule())
        Assert.False(oSecurity.AuthorizedSystem(200))
    End Sub

    <Fact>
    Public Sub CustomerDataComesFromTheIni()
        Dim sPath As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(sPath, "[KEYS_LNG]" & vbLf & "1=4711" & vbLf & "[KEYS_STR]" & vbLf & "1=Acme Trading" & vbLf & "2=Jo Bloggs" & vbLf)
        Try
            Dim oSecurity As New CSecurity
            oSecurity.Path = sPath
            Assert.Equal(4711, oSecurity.CustomerNumber)
            Assert.Equal("Jo Bloggs", oSecurity.UserName)
            Assert.Equal("Acme Trading", oSecurity.Company)
        Finally
            IO.File.Delete(sPath)
        End Try
    End Sub

End Class
