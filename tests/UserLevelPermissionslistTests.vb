Imports System.Text.RegularExpressions
Imports Xunit

' Listing user-level permissions (UserLevelPermissionslist.aspx): sorted, paged and printed, for admins
Public Class UserLevelPermissionslistTests
    ' Rows shown as "UserLevelID|TableName|Permission", only those whose table name ends with the suffix
    Private Shared Function Shown(ByVal body As String, ByVal suffix As String) As String()
        ' Looks only between the first <tbody> and the following </tbody>, and takes each <div>
        ' that holds plain text as one cell.
        Dim tbody = body.Substring(body.IndexOf("<tbody>"))
        Dim cells = Regex.Matches(tbody.Substring(0, tbody.IndexOf("</tbody>")), "<div>([^<]*)</div>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToList()
        ' Cells are grouped in threes in page order, and a row is kept only when its table name
        ' ends with the suffix; for example, "5|A_123|30" contains "_123|".
        Return Enumerable.Range(0, cells.Count \ 3).Select(Function(i) cells(3 * i) & "|" & cells(3 * i + 1) & "|" & cells(3 * i + 2)).Where(Function(s) s.Contains(suffix & "|")).ToArray()
    End Function

    ' Three rows on new levels lvl, lvl+1, lvl+2 (the highest levels), named A, C, B, with permissions 30, 10, 20
    Private Shared Function NewRows(ByVal t As String) As String()
        ' Each new level is above every level already in the table, so sorting by UserLevelID in
        ' descending order puts these rows first.
        Dim lvl = CInt(Db.Scalar("SELECT MAX([UserLevelID]) + 1 FROM [dbo].[UserLevelPermissions]"))
        Dim rows = {lvl & "|A" & t & "|30", (lvl + 1) & "|C" & t & "|10", (lvl + 2) & "|B" & t & "|20"}
        For Each r In rows
            Dim f = r.Split("|"c)
            Db.Scalar("INSERT INTO [dbo].[UserLevelPermissions] ([UserLevelID], [TableName], [Permission]) VALUES (@p0, @p1, @p2)", CInt(f(0)), f(1), CInt(f(2)))
        Next
        Return rows
    End Function

    Private Shared Function Click(ByVal c As SiteClient, ByVal body As String, ByVal column As String) As String
        ' Follows the sort link that the page offers for the column; clicking the same column a
        ' second time reverses the order, as the test below expects.
        Return c.Get(Regex.Match(body, "ew_Sort\(event,'(UserLevelPermissionslist\.aspx\?order=" & column & "&[^']*)'").Groups(1).Value).Body
    End Function

    <Fact>
    Public Sub AdminListsAndSortsByEachColumn()
        Dim t = "_" & DateTime.Now.Ticks
        ' A new user whose level holds both of the values tried one at a time in
        ' OnlyAdminsSeeThePermissions.
        Dim c = SiteClient.LoggedIn(Db.NewUser(1, "UserLevelPermissions", 8 + 64))
        Dim rows = NewRows(t)
        ' With every record on one page, all three test rows appear whatever the sort.
        Dim body = c.Get("UserLevelPermissionslist.aspx?RecPerPage=all").Body
        For Each col In {"UserLevelID", "TableName", "Permission"}
            ' Indexes into rows for the ascending order: by level A, C, B; by name A, B, C, which
            ' is 0, 2, 1; by permission 10, 20, 30, which is C, B, A, or 1, 2, 0.
            Dim idx = If(col = "UserLevelID", {0, 1, 2}, If(col = "TableName", {0, 2, 1}, {1, 2, 0}))
            body = Click(c, body, col)
            Assert.Equal(idx.Select(Function(i) rows(i)).ToArray(), Shown(body, t))
            body = Click(c, body, col)
            Assert.Equal(Enumerable.Reverse(idx).Select(Function(i) rows(i)).ToArray(), Shown(body, t))
        Next
    End Sub

    <Fact>
    Public Sub PagesMoveByStart()
        Dim t = "_" & DateTime.Now.Ticks
        Dim c = SiteClient.LoggedIn("admin", "admin")
        Dim rows = NewRows(t)
        Dim total = CInt(Db.Scalar("SELECT COUNT(*) FROM [dbo].[UserLevelPermissions]"))
        ' Two per page, by level in descending order: the first page holds the two highest levels,
        ' lvl+2 and lvl+1.
        Dim body = c.Get("UserLevelPermissionslist.aspx?RecPerPage=2&order=UserLevelID&ordertype=DESC").Body
        Assert.Equal({rows(2), rows(1)}, Shown(body, t))
        Assert.Contains("Records&nbsp;1&nbsp;to&nbsp;2&nbsp;of&nbsp;" & total & "<", body)
        Assert.Contains("href=""UserLevelPermissionslist.aspx?start=3""", body)

        ' Order and page size are not repeated here, yet the page keeps them; start=4 shows
        ' records 3 to 4, where record 3 is the row at lvl.
        body = c.Get("UserLevelPermissionslist.aspx?start=4").Body
        Assert.Equal({rows(0)}, Shown(body, t))
        Assert.Contains("Records&nbsp;3&nbsp;to&nbsp;4&nbsp;of&nbsp;" & total & "<", body)
        Assert.Contains("href=""UserLevelPermissionslist.aspx?start=1""", body)
        ' With no parameters, the same page comes back.
        Assert.Equal({rows(0)}, Shown(c.Get("UserLevelPermissionslist.aspx").Body, t))

        ' The first record of the last two-record page; for example, 7 or 8 records give 7, so the
        ' page reads 7 to 7 or 7 to 8.
        Dim last = ((total - 1) \ 2) * 2 + 1
        ' A start or page number past the end must show the last page.
        Assert.Contains("Records&nbsp;" & last & "&nbsp;to&nbsp;" & total & "&nbsp;of&nbsp;" & total & "<", c.Get("UserLevelPermissionslist.aspx?start=99999").Body)
        Assert.Contains("Records&nbsp;" & last & "&nbsp;to&nbsp;" & total & "&nbsp;of&nbsp;" & total & "<", c.Get("UserLevelPermissionslist.aspx?pageno=99999").Body)
    End Sub

    <Fact>
    Public Sub PrintShowsAllRowsWithoutMenuOrPager()
        Dim t = "_" & DateTime.Now.Ticks
        Dim c = SiteClient.LoggedIn("admin", "admin")
        Dim rows = NewRows(t)
        ' Sets the name ascending order and a page size of two in the session before printing, on
        ' a page that still shows the menu.
        Dim body = c.Get("UserLevelPermissionslist.aspx?RecPerPage=2&order=TableName&ordertype=ASC").Body
        Assert.Contains("ewMenu", body)
        ' The print view must list every record, in spite of the page size of two, in the
        ' session's name order A, B, C, with no menu, pager or sort links.
        body = c.Get("UserLevelPermissionslist.aspx?export=print").Body
        Assert.Equal({rows(0), rows(2), rows(1)}, Shown(body, t))
        Assert.Equal(CInt(Db.Scalar("SELECT COUNT(*) FROM [dbo].[UserLevelPermissions]")), Regex.Matches(body, "name=""UserLevelPermissions_list_row_").Count)
        Assert.DoesNotContain("ewMenu", body)
        Assert.DoesNotContain("ewPager", body)
        Assert.DoesNotContain("ew_Sort", body)
    End Sub

    <Fact>
    Public Sub OnlyAdminsSeeThePermissions()
        Dim t = "_" & DateTime.Now.Ticks
        NewRows(t)
        ' A client that is not logged in is redirected to the login page.
        Assert.EndsWith("/Admin/login.aspx", New SiteClient().Get("UserLevelPermissionslist.aspx").Location)
        ' With only the first value, the user is logged in but still redirected to login.
        Dim r = SiteClient.LoggedIn(Db.NewUser(1, "UserLevelPermissions", 8)).Get("UserLevelPermissionslist.aspx")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/login.aspx", r.Location)

        ' With only the second value, the page loads but shows a denial message and none of the
        ' new rows.
        r = SiteClient.LoggedIn(Db.NewUser(1, "UserLevelPermissions", 64)).Get("UserLevelPermissionslist.aspx")
        Assert.Equal(200, r.Status)
        Assert.Contains("You do not have permission to access", r.Body)
        Assert.DoesNotContain(t, r.Body)
    End Sub
End Class
