Imports Xunit

' Adding a client company (ClientCompanyadd.aspx): the row gets the user's parent user ID as CompanyID
Public Class ClientCompanyaddTests
    ''' <summary>
    ''' Adds a Client row; the returned number is what the tests post as x_ClientID.
    ''' </summary>
    Private Shared Function NewClient(ByVal name As String) As Integer
        Return Db.Insert("INSERT INTO [dbo].[Client] ([ClientName]) VALUES (@p0)", name)
    End Function

    ''' <summary>
    ''' Counts ClientCompany rows linked to one client.
    ''' </summary>
    Private Shared Function Count(ByVal clientID As Integer) As Integer
        Return CInt(Db.Scalar("SELECT COUNT(*) FROM [dbo].[ClientCompany] WHERE [ClientID] = @p0", clientID))
    End Function

    <Fact>
    Public Sub UserAddsClientCompaniesForParentCompany()
        Dim t = DateTime.Now.Ticks
        ' The parent ID is derived from the ticks and falls in 1000..100999. For example, ticks
        ' ending in 12345 give 13345. The CompanyID check then shows the value came from the user
        ' and not from the form.
        Dim parent = CInt(t Mod 100000) + 1000
        Dim clients = {NewClient("Client" & t), NewClient("Other" & t)}
        ' The user is created under that parent ID with mask 1, which lets the adds below succeed.
        Dim c = SiteClient.LoggedIn(Db.NewUser(parent, "ClientCompany", 1))

        Dim r = c.Get("ClientCompanyadd.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains("Client" & t, r.Body)
        For Each id In clients
            ' x_CompanyID=1 is posted, but the row must get the parent ID, so the posted value is
            ' not used.
            r = c.Post("ClientCompanyadd.aspx", "a_add", "A", "x_ClientID", CStr(id), "x_CompanyID", "1")
            Assert.Equal(302, r.Status)
            Assert.EndsWith("/Admin/ClientCompanylist.aspx", r.Location)
            Dim row = Db.Rows("SELECT * FROM [dbo].[ClientCompany] WHERE [ClientID] = @p0", id).Single()
            Assert.Equal(parent, CInt(row("CompanyID")))
            ' Date_Add is set by the page, so it is checked to be within two minutes of now.
            Assert.InRange(CDate(row("Date_Add")), DateTime.Now.AddMinutes(-2), DateTime.Now.AddMinutes(2))
        Next
        ' Two successful adds show two messages on the next view.
        Assert.Contains("<p class=""ewSuccessMessage"">Add succeeded<br />Add succeeded</p>", c.Get("ClientCompanyadd.aspx").Body)
    End Sub

    ' The page's load runs once per request: the message is shown once
    <Fact>
    Public Sub NoClientChosenShowsRequiredMessageOnce()
        Dim c = SiteClient.LoggedIn(Db.NewUser(1, "ClientCompany", 1))
        ' Counting the whole table before and after shows the refused post inserted nothing.
        Dim before = CInt(Db.Scalar("SELECT COUNT(*) FROM [dbo].[ClientCompany]"))
        Dim r = c.Post("ClientCompanyadd.aspx", "a_add", "A", "x_ClientID", "")
        Assert.Equal(200, r.Status)
        ' The match covers the whole paragraph, so a second copy of the message joined by <br />
        ' would fail it.
        Assert.Contains("<p class=""ewErrorMessage"">Please enter required field - Client</p>", r.Body)
        Assert.Equal(before, CInt(Db.Scalar("SELECT COUNT(*) FROM [dbo].[ClientCompany]")))
    End Sub

    <Fact>
    Public Sub ClientCompanyIDCopiesRowAndUnknownIDGoesToList()
        Dim client = NewClient("Client" & DateTime.Now.Ticks)
        ' This source row for the copy has CompanyID 1.
        Dim id = Db.Insert("INSERT INTO [dbo].[ClientCompany] ([ClientID], [CompanyID]) VALUES (@p0, 1)", client)
        Dim c = SiteClient.LoggedIn(Db.NewUser(1, "ClientCompany", 1))

        ' ClientCompanyID in the query fills the form with the source row's client selected.
        Assert.Contains("<option value=""" & client & """ selected=""selected"">", c.Get("ClientCompanyadd.aspx?ClientCompanyID=" & id).Body)
        ' An unknown ID redirects to the list, and "No records found" shows on the next view.
        Dim r = c.Get("ClientCompanyadd.aspx?ClientCompanyID=99999999")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/ClientCompanylist.aspx", r.Location)
        Assert.Contains("<p class=""ewErrorMessage"">No records found</p>", c.Get("ClientCompanyadd.aspx").Body)
        ' Only the source row exists for this client, so neither request added a row.
        Assert.Equal(1, Count(client))
    End Sub

    <Fact>
    Public Sub UserWithoutAddPermissionIsSentToList()
        Dim client = NewClient("Client" & DateTime.Now.Ticks)
        ' Mask 8 does not include 1, so this user cannot add.
        Dim c = SiteClient.LoggedIn(Db.NewUser(1, "ClientCompany", 8))
        Dim r = c.Post("ClientCompanyadd.aspx", "a_add", "A", "x_ClientID", CStr(client))
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/ClientCompanylist.aspx", r.Location)
        ' The post redirected and nothing was inserted for the client.
        Assert.Equal(0, Count(client))
    End Sub
End Class
