' Posts to the organisation's API stand-in (stubs/ApiServer) through the program's own call.
Public Class ApiStandInTests

    Private Function Post(org As String, kind As String, json As String) As String
        Return CommonStuff.PostRESTDataNoAuth(CommonStuff.DefaultAPIUrl & "/org/" & org & "/ldap/" & kind, json)
    End Function

    <Fact>
    Public Sub EachAnswerOfTheStandIn()
        Dim email As String = Guid.NewGuid().ToString("N") & "@example.com"
        Dim user As String = "{""oLdapUser"": {""FullName"":""A B"",""Email"":""" & email & """,""Phone"":""1"",""Role"":""UL2"",""ChangeAgent"":""x"",""SendEmail"":""0""}}"
        Assert.True(CommonStuff.HaveInternetConnection())
        Assert.Equal("MSG01", Post("1001", "user", user))
        Assert.Equal("INFO001", Post("1001", "user", user))
        Assert.Equal("ERR003", Post("1001", "user", user.Replace("UL2", "UL9")))
        Assert.Equal("ERR002", Post("1002", "user", user))
        Assert.Equal("ERR001", Post("9999", "user", user))
        Assert.Matches("holds \d+ users", Post("1001", "sync", "{""oLdapSync"": {""ChangeAgent"":""x""}}"))
    End Sub

End Class
