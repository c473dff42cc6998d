Imports Xunit

' Logging in: every page sends a user who is not logged in to login.aspx, which returns to the page asked for
Public Class LoginTests
    <Fact>
    Public Sub UserWhoIsNotLoggedInLogsInAndComesBack()
        Dim c As New SiteClient
        Dim r = c.Get("Companylist.aspx?cmd=reset")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/login.aspx", r.Location)

        r = c.Post("login.aspx", "username", "admin", "password", "wrong")
        Assert.Equal(200, r.Status)
        Assert.Contains("Incorrect user ID or password", r.Body)

        r = c.Post("login.aspx", "username", "admin", "password", "admin")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/Companylist.aspx?cmd=reset", r.Location)
        Assert.Equal(200, c.Get("Companylist.aspx").Status)
    End Sub

    <Fact>
    Public Sub UnknownUserIsRefused()
        Dim r = New SiteClient().Post("login.aspx", "username", "nobody", "password", "admin")
        Assert.Contains("Incorrect user ID or password", r.Body)
    End Sub
End Class
