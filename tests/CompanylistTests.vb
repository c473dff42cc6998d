Imports System.Text.RegularExpressions
Imports Xunit

' Company list: search by country and city (kept in session until Show all), sort, page, print, permissions
Public Class CompanylistTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own tag and its own
    ''' countries, cities and companies.
    ''' </summary>
    Private ReadOnly Tag As String = "Co" & DateTime.Now.Ticks
    Private ReadOnly CountryA, CountryB, CityA1 As Integer

    ' Country A: n1 (phone 3), n2 (phone 1), n3 (phone 2); country B: n4
    Public Sub New()
        CountryA = Db.Insert("INSERT INTO [dbo].[Country] ([Name_Unused]) VALUES (@p0)", Tag & "A")
        CountryB = Db.Insert("INSERT INTO [dbo].[Country] ([Name_Unused]) VALUES (@p0)", Tag & "B")
        For Each id In {CountryA, CountryB}
            Db.Insert("INSERT INTO [dbo].[Agents] ([AgentName_Unused], [CountryID]) VALUES (@p0, @p1)", Tag, id)
        Next
        CityA1 = Db.Insert("INSERT INTO [dbo].[City] ([CountryID], [Name_Unused]) VALUES (@p0, @p1)", CountryA, Tag & "A1")
        Dim cityA2 = Db.Insert("INSERT INTO [dbo].[City] ([CountryID], [Name_Unused]) VALUES (@p0, @p1)", CountryA, Tag & "A2")
        Dim cityB = Db.Insert("INSERT INTO [dbo].[City] ([CountryID], [Name_Unused]) VALUES (@p0, @p1)", CountryB, Tag & "B1")
        For Each co As Object() In {New Object() {"n1", CountryA, CityA1, "3"}, New Object() {"n2", CountryA, cityA2, "1"}, New Object() {"n3", CountryA, CityA1, "2"}, New Object() {"n4", CountryB, cityB, "4"}}
            Db.Insert("INSERT INTO [dbo].[Company] ([Name_Unused], [CountryID], [CityID], [Phone]) VALUES (@p0, @p1, @p2, @p3)", Tag & "_" & co(0), co(1), co(2), co(3))
        Next
    End Sub

    ' This test's companies in the order shown
    Private Function Names(ByVal body As String) As String
        ' Lists the n-suffixes of this test's companies in page order, joined by commas, for
        ' example "n1,n3". Rows without this Tag do not match and are ignored.
        Return String.Join(",", Regex.Matches(body, Tag & "_(n\d)").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
    End Function

    Private Shared Function SortUrl(ByVal body As String, ByVal field As String) As String
        ' Takes the URL from the header's ew_Sort(event,'...') call for the field, so the test
        ' follows the page's own sort link. An empty string comes back when no link matches.
        Return Regex.Match(body, "ew_Sort\(event,'([^']*order=" & field & "&[^']*)'").Groups(1).Value
    End Function

    <Fact>
    Public Sub UserSearchesSortsAndPagesCompanies()
        Dim c = SiteClient.LoggedIn("admin", "admin")
        ' A search with equality operators for country A and no city lists the three A companies,
        ' and page size 1000 is selected.
        Dim r = c.Get("Companylist.aspx?z_CountryID=%3D&x_CountryID=" & CountryA & "&z_CityID=%3D&x_CityID=&Submit=Search")
        Assert.Equal("n1,n2,n3", Names(r.Body))
        Assert.Contains("<option value=""1000"" selected=""selected"">", r.Body)
        ' Country and city are shown by name, each in its own div.
        Assert.Contains("<div>" & Tag & "A</div>", r.Body)
        Assert.Contains("<div>" & Tag & "A1</div>", r.Body)

        ' The first click sorts by phone ascending, giving n2 (1), n3 (2), n1 (3); the second
        ' click reverses it.
        r = c.Get(SortUrl(r.Body, "Phone"))
        Assert.Equal("n2,n3,n1", Names(r.Body))
        r = c.Get(SortUrl(r.Body, "Phone"))
        Assert.Equal("n1,n3,n2", Names(r.Body))

        ' The search and the descending sort carry over. RecPerPage=2 shows n1 and n3, start=3
        ' shows the third record n2, and pageno=1 goes back to the first page.
        Assert.Equal("n1,n3", Names(c.Get("Companylist.aspx?RecPerPage=2").Body))
        Assert.Equal("n2", Names(c.Get("Companylist.aspx?start=3").Body))
        Assert.Equal("n1,n3", Names(c.Get("Companylist.aspx?pageno=1").Body))

        ' Country A with city A1 gives n1 and n3. Country B with city A1 matches nothing, because
        ' both conditions must hold.
        r = c.Get("Companylist.aspx?RecPerPage=all&x_CountryID=" & CountryA & "&x_CityID=" & CityA1)
        Assert.Equal("n1,n3", Names(r.Body))
        r = c.Get("Companylist.aspx?x_CountryID=" & CountryB & "&x_CityID=" & CityA1)
        Assert.Equal("", Names(r.Body))
        Assert.Contains("No records found", r.Body)

        ' cmd=reset clears the search, so all four appear. The phone sort is still descending: n4
        ' (4), n1 (3), n3 (2), n2 (1).
        r = c.Get("Companylist.aspx?cmd=reset")
        Assert.Equal("n4,n1,n3,n2", Names(r.Body))
    End Sub

    <Fact>
    Public Sub PageNumberAndPageSizeAreKeptInRange()
        Dim c = SiteClient.LoggedIn("admin", "admin")
        c.Get("Companylist.aspx?RecPerPage=2&x_CountryID=" & CountryA)
        ' Country A has 3 records, 2 per page. pageno=9 is past the end and lands on the last
        ' page, which starts at record 3 and holds only n3.
        Dim r = c.Get("Companylist.aspx?pageno=9")
        Assert.Equal("n3", Names(r.Body))
        Assert.Contains("Records&nbsp;3&nbsp;to&nbsp;3&nbsp;of&nbsp;3", r.Body)
        ' The restored search keeps its page; a new one starts at the first
        Assert.Equal("n3", Names(c.Get("Companylist.aspx").Body))
        Assert.Equal("n1,n2", Names(c.Get("Companylist.aspx?x_CountryID=" & CountryA).Body))
        ' ALL shows every record, and a value that is not a number falls back to 1000.
        r = c.Get("Companylist.aspx?RecPerPage=ALL")
        Assert.Equal("n1,n2,n3", Names(r.Body))
        Assert.Contains("<option value=""ALL"" selected=""selected"">", r.Body)
        Assert.Contains("<option value=""1000"" selected=""selected"">", c.Get("Companylist.aspx?RecPerPage=abc").Body)
    End Sub

    <Fact>
    Public Sub PrintShowsTheListWithoutMenuSearchPanelPagerAndSortLinks()
        ' The print view of country A lists all three companies with no menu, search form, pager
        ' or sort links.
        Dim r = SiteClient.LoggedIn("admin", "admin").Get("Companylist.aspx?export=print&x_CountryID=" & CountryA)
        Assert.Equal("n1,n2,n3", Names(r.Body))
        For Each s In {"ewMenu", "fCompanylistsrch", "ewpagerform", "ew_Sort("}
            Assert.DoesNotContain(s, r.Body)
        Next
    End Sub

    <Fact>
    Public Sub UserWithoutListPermissionIsSentToLoginAndWithoutSearchPermissionCannotSearch()
        ' Mask 16 lacks 8 and is sent to login; mask 8 alone gets the list.
        Dim r = SiteClient.LoggedIn(Db.NewUser(Nothing, "Company", 16)).Get("Companylist.aspx")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/login.aspx", r.Location)

        ' Without search permission the form is absent and x_CountryID is not applied, so all four
        ' companies are listed.
        r = SiteClient.LoggedIn(Db.NewUser(Nothing, "Company", 8)).Get("Companylist.aspx?RecPerPage=all&x_CountryID=" & CountryA)
        Assert.Equal(200, r.Status)
        Assert.DoesNotContain("fCompanylistsrch", r.Body)
        Assert.Equal("n1,n2,n3,n4", Names(r.Body))
    End Sub

    ' The search form's Country and City lists are filled by ewlookup.aspx, from the SQL that the page sends encrypted
    <Fact>
    Public Sub SearchListsAreFilledFromTheLookupByTheChosenCountry()
        Dim c = SiteClient.LoggedIn("admin", "admin")
        Dim body = c.Get("Companylist.aspx?cmd=reset").Body
        ' Reads the value the page puts in the hidden s_ field for the given list; the lookup
        ' posts below send it back as s.
        Dim sql = Function(id As String) Regex.Match(body, "id=""s_" & id & """ value=""([^""]+)""").Groups(1).Value
        ' f is the parent country, and the reply holds its two cities as options, A1 then A2.
        Dim cities = c.Post("ewlookup.aspx", "s", sql("x_CityID"), "f", CStr(CountryA)).Body
        Assert.Matches("^<option value=""" & CityA1 & """>" & Tag & "A1</option>\s*<option value=""\d+"">" & Tag & "A2</option>\s*$", cities)
        ' An empty parent gives no options.
        Assert.Equal("", c.Post("ewlookup.aspx", "s", sql("x_CityID"), "f", "").Body.Trim())
        ' A parent value with extra SQL text after the ID does not bring in country B's city.
        Assert.DoesNotContain(Tag & "B1", c.Post("ewlookup.aspx", "s", sql("x_CityID"), "f", CountryA & ") OR (1=1").Body)
        ' The country list takes no parent and includes both countries.
        Dim countries = c.Post("ewlookup.aspx", "s", sql("x_CountryID"), "f", "").Body
        Assert.Contains(">" & Tag & "A</option>", countries)
        Assert.Contains(">" & Tag & "B</option>", countries)
    End Sub
End Class
