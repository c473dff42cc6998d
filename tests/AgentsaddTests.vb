Imports Xunit

' Adding an agent (Agentsadd.aspx): a user with add permission fills the form and the row is inserted
Public Class AgentsaddTests
    ''' <summary>
    ''' Adds a Country row with the given name and IsActiveWebsite flag. Callers use the returned
    ''' number as that country's CountryID when they post or compare.
    ''' </summary>
    Private Shared Function NewCountry(ByVal name As String, ByVal active As Integer) As Integer
        Return Db.Insert("INSERT INTO [dbo].[Country] ([Name_Unused], [IsActiveWebsite]) VALUES (@p0, @p1)", name, active)
    End Function

    <Fact>
    Public Sub UserAddsAgentsWithUserAndDate()
        ' The tick count goes into every name, so lookups by name find this run's rows and not
        ' rows left over from earlier runs.
        Dim t = DateTime.Now.Ticks
        ' B is added before A, so the order check below fails if the list just follows insertion
        ' order. Off has IsActiveWebsite 0 and must stay out of the form's country list.
        Dim b = NewCountry("B" & t, 1), a = NewCountry("A" & t, 1), off = NewCountry("Off" & t, 0)
        Dim user = Db.NewUser(1, "Agents", 1)
        Dim uid = CInt(Db.Scalar("SELECT [UserID] FROM [dbo].[Users] WHERE [UserName] = @p0", user))
        Dim c = SiteClient.LoggedIn(user)

        Dim r = c.Get("Agentsadd.aspx")
        Assert.Equal(200, r.Status)
        ' IndexOf > 0 requires A's name to be on the page, and the comparison requires it to come
        ' before B's.
        Assert.True(r.Body.IndexOf("A" & t) > 0 AndAlso r.Body.IndexOf("A" & t) < r.Body.IndexOf("B" & t))
        Assert.DoesNotContain("Off" & t, r.Body)
        ' A new form starts with Show checked.
        Assert.Contains("name=""x_Show"" id=""x_Show"" value=""1"" checked=""checked""", r.Body)

        For Each n In {"One", "Two"}
            ' x_UserID_Add and x_Date_Add are posted with made-up values. The row checks below
            ' expect the logged-in user's ID and the current time, so the page must not take these
            ' fields from the form. Agent One posts Show 1 and Agent Two posts Show 0.
            r = c.Post("Agentsadd.aspx", "a_add", "A", "x_AgentName_Unused", "Agent" & n & t, "x_CountryID", CStr(a), "x_Show", If(n = "One", "1", "0"), "x_UserID_Add", "999", "x_Date_Add", "2000-01-01")
            Assert.Equal(302, r.Status)
            Assert.EndsWith("/Admin/Agentslist.aspx", r.Location)
            Dim row = Db.Rows("SELECT * FROM [dbo].[Agents] WHERE [AgentName_Unused] = @p0", "Agent" & n & t).Single()
            Assert.Equal(a, CInt(row("CountryID")))
            Assert.Equal(n = "One", CBool(row("Show")))
            Assert.Equal(uid, CInt(row("UserID_Add")))
            ' The window is two minutes either side of now, which leaves room for the time between
            ' the insert and this check.
            Assert.InRange(CDate(row("Date_Add")), DateTime.Now.AddMinutes(-2), DateTime.Now.AddMinutes(2))
        Next
        ' Each of the two adds leaves a message. The next view of the page shows both together,
        ' joined by a line break.
        Assert.Contains("<p class=""ewSuccessMessage"">Add succeeded<br />Add succeeded</p>", c.Get("Agentsadd.aspx").Body)
    End Sub

    <Fact>
    Public Sub MissingNameOrCountryShowsRequiredMessagesAndKeepsInput()
        Dim t = DateTime.Now.Ticks
        Dim c = SiteClient.LoggedIn(Db.NewUser(1, "Agents", 1))
        ' An empty name and an empty country give both required-field messages in field order. The
        ' typed Phone value comes back in the form.
        Dim r = c.Post("Agentsadd.aspx", "a_add", "A", "x_AgentName_Unused", "", "x_CountryID", "", "x_Phone", "P" & t)
        Assert.Equal(200, r.Status)
        Assert.Contains("<p class=""ewErrorMessage"">Please enter required field - Agent Name<br />Please enter required field - Country</p>", r.Body)
        Assert.Contains("value=""P" & t & """", r.Body)

        ' With only the country missing, only its message appears and the typed name is kept.
        r = c.Post("Agentsadd.aspx", "a_add", "A", "x_AgentName_Unused", "Agent" & t, "x_CountryID", "")
        Assert.Contains("<p class=""ewErrorMessage"">Please enter required field - Country</p>", r.Body)
        Assert.Contains("value=""Agent" & t & """", r.Body)
        ' Neither refused post may have inserted a row; the check matches by either the name or
        ' the phone.
        Assert.Equal(0, CInt(Db.Scalar("SELECT COUNT(*) FROM [dbo].[Agents] WHERE [AgentName_Unused] = @p0 OR [Phone] = @p1", "Agent" & t, "P" & t)))
    End Sub

    <Fact>
    Public Sub AgentIDCopiesAgentAndUnknownIDGoesToList()
        Dim t = DateTime.Now.Ticks
        Dim country = NewCountry("C" & t, 1)
        Dim id = Db.Insert("INSERT INTO [dbo].[Agents] ([AgentName_Unused], [CountryID], [Phone], [Show]) VALUES (@p0, @p1, @p2, 0)", "Agent" & t, country, "P" & t)
        Dim c = SiteClient.LoggedIn(Db.NewUser(1, "Agents", 1))

        ' AgentID in the query fills the add form from that agent's name, phone and country. Show
        ' is unchecked because the source row has 0.
        Dim r = c.Get("Agentsadd.aspx?AgentID=" & id)
        Assert.Contains("value=""Agent" & t & """", r.Body)
        Assert.Contains("value=""P" & t & """", r.Body)
        Assert.Contains("<option value=""" & country & """ selected=""selected"">", r.Body)
        Assert.Contains("name=""x_Show"" id=""x_Show"" value=""1"" />", r.Body)

        ' An ID with no row redirects to the list, and "No records found" appears on the next
        ' view.
        r = c.Get("Agentsadd.aspx?AgentID=99999999")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/Agentslist.aspx", r.Location)
        Assert.Contains("<p class=""ewErrorMessage"">No records found</p>", c.Get("Agentsadd.aspx").Body)
    End Sub

    <Fact>
    Public Sub UserWithoutAddPermissionIsSentToList()
        Dim t = DateTime.Now.Ticks
        Dim country = NewCountry("C" & t, 1)
        ' The mask 8 + 16 does not include 1, the value the other tests give a user who may add.
        ' Both the GET and the POST go to the list, and nothing is inserted.
        Dim c = SiteClient.LoggedIn(Db.NewUser(1, "Agents", 8 + 16))
        Dim r = c.Get("Agentsadd.aspx")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/Agentslist.aspx", r.Location)
        r = c.Post("Agentsadd.aspx", "a_add", "A", "x_AgentName_Unused", "Agent" & t, "x_CountryID", CStr(country))
        Assert.EndsWith("/Admin/Agentslist.aspx", r.Location)
        Assert.Equal(0, CInt(Db.Scalar("SELECT COUNT(*) FROM [dbo].[Agents] WHERE [AgentName_Unused] = @p0", "Agent" & t)))

        ' A client that never logged in is sent to the login page instead.
        r = New SiteClient().Get("Agentsadd.aspx")
        Assert.EndsWith("/Admin/login.aspx", r.Location)
    End Sub
End Class
