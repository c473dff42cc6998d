Imports Xunit

' Deleting applications (Applicationdelete.aspx): ?ApplicationID=n shows the record, a post of a_delete=D with key_m keys deletes
Public Class ApplicationdeleteTests
    ''' <summary>
    ''' Adds an Application row with an _EN copy of the name. The delete page is expected to show
    ''' that copy.
    ''' </summary>
    Private Shared Function NewApp(ByVal name As String) As Integer
        Return Db.Insert("INSERT INTO [dbo].[Application] ([ApplicationName], [ApplicationName_EN], [ViewsAR]) VALUES (@p0, @p1, 7)", name, name & "_EN")
    End Function

    ''' <summary>
    ''' True when exactly one row has this ID; after a delete the count is 0.
    ''' </summary>
    Private Shared Function Exists(ByVal id As Integer) As Boolean
        Return CInt(Db.Scalar("SELECT COUNT(*) FROM [dbo].[Application] WHERE [ApplicationID] = @p0", id)) = 1
    End Function

    <Fact>
    Public Sub DeletesOneThenTwoApplications()
        Dim name = "App" & DateTime.Now.Ticks
        Dim a = NewApp(name & "a"), b = NewApp(name & "b"), c = NewApp(name & "c")
        Dim site = SiteClient.LoggedIn("admin", "admin")
        ' The confirm view shows the record and carries its ID in a key_m field, which the post
        ' below sends back.
        Dim r = site.Get("Applicationdelete.aspx?ApplicationID=" & a)
        Assert.Equal(200, r.Status)
        Assert.Contains(name & "a_EN", r.Body)
        Assert.Contains("name=""key_m"" id=""key_m"" value=""" & a & """", r.Body)

        ' a_delete=D with a single key_m deletes just that application; b must remain.
        r = site.Post("Applicationdelete.aspx", "a_delete", "D", "key_m", a.ToString())
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/Applicationlist.aspx", r.Location)
        Assert.False(Exists(a))
        Assert.True(Exists(b))
        ' The success message is shown on the next view of the page.
        Assert.Contains("Delete succeeded", site.Get("Applicationdelete.aspx?ApplicationID=" & b).Body)

        ' Repeating key_m deletes several records in one post.
        r = site.Post("Applicationdelete.aspx", "a_delete", "D", "key_m", b.ToString(), "key_m", c.ToString())
        Assert.Equal(302, r.Status)
        Assert.False(Exists(b))
        Assert.False(Exists(c))
    End Sub

    <Fact>
    Public Sub NoKeyOrUnknownKeysGoToTheList()
        Dim site = SiteClient.LoggedIn("admin", "admin")
        ' A missing key, an unknown key, a non-numeric key and an unknown posted key all redirect
        ' to the list.
        For Each r In {site.Get("Applicationdelete.aspx"), site.Get("Applicationdelete.aspx?ApplicationID=987654321"),
                       site.Get("Applicationdelete.aspx?ApplicationID=abc"), site.Post("Applicationdelete.aspx", "a_delete", "D", "key_m", "987654321")}
            Assert.Equal(302, r.Status)
            Assert.EndsWith("/Admin/Applicationlist.aspx", r.Location)
        Next
    End Sub

    <Fact>
    Public Sub UserWithoutDeletePermissionDoesNotDelete()
        Dim a = NewApp("Keep" & DateTime.Now.Ticks)
        ' Without a login, even a delete post goes to the login page.
        Dim r = New SiteClient().Post("Applicationdelete.aspx", "a_delete", "D", "key_m", a.ToString())
        Assert.EndsWith("/Admin/login.aspx", r.Location)
        ' The mask has each listed bit except 2. The test expects this user not to delete: the
        ' post redirects and the row survives.
        Dim site = SiteClient.LoggedIn(Db.NewUser(Nothing, "Application", 1 + 4 + 8 + 16 + 32))
        r = site.Post("Applicationdelete.aspx", "a_delete", "D", "key_m", a.ToString())
        Assert.Equal(302, r.Status)
        Assert.True(Exists(a))
    End Sub
End Class
