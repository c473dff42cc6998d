Imports Xunit

' A branch's contact dictionary (CompanyBranchContactDictionarylist.aspx): list under the branch, grid add and grid edit
Public Class CompanyBranchContactDictionarylistTests
    Const Page = "CompanyBranchContactDictionarylist.aspx"

    ''' <summary>
    ''' Adds a branch under company 1; the returned number is the BranchID used in showmaster links.
    ''' </summary>
    Private Shared Function NewBranch(ByVal name As String) As Integer
        Return Db.Insert("INSERT INTO [dbo].[CompanyBranch] ([CompanyID], [BranchName]) VALUES (1, @p0)", name)
    End Function

    ''' <summary>
    ''' Adds an entry with Show 0 for a branch at the given Sort position and returns its
    ''' DictionaryID.
    ''' </summary>
    Private Shared Function NewEntry(ByVal branch As Integer, ByVal title As String, ByVal sort As Integer) As Integer
        Return Db.Insert("INSERT INTO [dbo].[CompanyBranchContactDictionary] ([BranchID], [Title], [Sort], [Show]) VALUES (@p0, @p1, @p2, 0)", branch, title, sort)
    End Function

    ''' <summary>
    ''' Entries are ordered by Sort, so assertions compare titles in the order the list shows them.
    ''' </summary>
    Private Shared Function Entries(ByVal branch As Integer) As List(Of Dictionary(Of String, Object))
        Return Db.Rows("SELECT * FROM [dbo].[CompanyBranchContactDictionary] WHERE [BranchID] = @p0 ORDER BY [Sort]", branch)
    End Function

    ' The fields of one grid row as a browser posts them (an unchecked Show is not posted)
    Private Shared Function Row(ByVal i As Integer, ByVal id As String, ByVal lang As String, ByVal title As String, ByVal sort As String, ByVal show As Boolean) As String()
        ' Names and values alternate in one flat array. Each x<i>_ field has an o<i>_ partner
        ' posted empty.
        Dim f As New List(Of String) From {"x" & i & "_DictionaryID", id, "x" & i & "_LanguageID", lang, "o" & i & "_LanguageID", "",
            "x" & i & "_Title", title, "o" & i & "_Title", "", "x" & i & "_Details", "", "o" & i & "_Details", "", "x" & i & "_Sort", sort, "o" & i & "_Sort", ""}
        If show Then f.AddRange({"x" & i & "_Show", "1"})
        Return f.ToArray()
    End Function

    Private Shared Function Grid(ByVal c As SiteClient, ByVal action As String, ParamArray rows()() As String) As Reply
        ' key_count equals the number of rows passed, so the page reads row indexes 1 to N.
        Dim f As New List(Of String) From {"t", "CompanyBranchContactDictionary", "a_list", action, "key_count", CStr(rows.Length)}
        For Each r In rows
            ' Each row's name/value pairs are appended in order after the header pairs.
            f.AddRange(r)
        Next
        Return c.Post(Page, f.ToArray())
    End Function

    <Fact>
    Public Sub UserAddsAndEditsBranchEntriesInTheGrid()
        Dim n = DateTime.Now.Ticks
        Dim lang = Db.Insert("INSERT INTO [dbo].[Language] ([Name]) VALUES (@p0)", "Lang" & n)
        Dim branch = NewBranch("Branch" & n)
        ' Mask 13 is 1 + 4 + 8; with it both the grid insert and the grid update below succeed.
        Dim user = Db.NewUser(Nothing, "CompanyBranchContactDictionary", 13)
        Dim c = SiteClient.LoggedIn(user)
        ' Opening the list under the branch makes it the parent for later grid rows. The rows
        ' inserted below are found by this BranchID, although no BranchID is posted.
        Assert.Contains("Branch" & n, c.Get(Page & "?showmaster=CompanyBranch&BranchID=" & branch).Body)
        ' gridaddcnt=3 gives three blank rows, shown by key_count 3.
        Assert.Contains("name=""key_count"" id=""key_count"" value=""3""", c.Get(Page & "?a=gridadd&gridaddcnt=3").Body)

        ' Row 2 is blank and is skipped, while rows 1 and 3 are inserted. By Sort, Email (1) comes
        ' before Phone (2), so rows(1) is Phone, with the language and Show set.
        Dim r = Grid(c, "gridinsert", Row(1, "", CStr(lang), "Phone", "2", True), Row(2, "", "", "", "", False), Row(3, "", "", "Email", "1", False))
        Assert.Contains("Insert succeeded", r.Body)
        Assert.Contains("Lang" & n, r.Body)
        Dim rows = Entries(branch)
        Assert.Equal({"Email", "Phone"}, rows.Select(Function(x) CStr(x("Title"))))
        Assert.Equal(lang, CInt(rows(1)("LanguageID")))
        Assert.True(CBool(rows(1)("Show")))
        Dim userID = CInt(Db.Scalar("SELECT [UserID] FROM [dbo].[Users] WHERE [UserName] = @p0", user))
        ' UserID_Add comes from the logged-in user, not from the form.
        Assert.Equal(userID, CInt(rows(0)("UserID_Add")))

        Assert.Contains("value=""gridupdate""", c.Get(Page & "?a=gridedit").Body)
        ' Rows are matched by DictionaryID. Email becomes Mail with Sort 5 and Show on; Phone
        ' becomes Tel with Sort 3. By Sort the order is now Tel, Mail.
        r = Grid(c, "gridupdate", Row(1, CStr(rows(0)("DictionaryID")), "", "Mail", "5", True), Row(2, CStr(rows(1)("DictionaryID")), CStr(lang), "Tel", "3", False))
        Assert.Contains("Update succeeded", r.Body)
        rows = Entries(branch)
        Assert.Equal({"Tel", "Mail"}, rows.Select(Function(x) CStr(x("Title"))))
        Assert.True(CBool(rows(1)("Show")))
        Assert.Equal(userID, CInt(rows(0)("UserID_Edit")))
    End Sub

    <Fact>
    Public Sub RowAddedInGridEditIsInsertedAndABlankOneSkipped()
        Dim n = DateTime.Now.Ticks
        Dim branch = NewBranch("Branch" & n)
        Dim id = NewEntry(branch, "Keep" & n, 1)
        Dim c = SiteClient.LoggedIn("admin", "admin")
        ' The edit grid offers the add-row control, so new rows can be posted with the update.
        Assert.Contains("ew_AddGridRow(this)", c.Get(Page & "?showmaster=CompanyBranch&BranchID=" & branch & "&a=gridedit").Body)

        ' k2_action and k3_action mark rows 2 and 3 as new rows inside the update. Row 3 is blank
        ' and skipped, row 2 is inserted, and row 1 is updated by its ID.
        Dim r = Grid(c, "gridupdate", Row(1, CStr(id), "", "Changed" & n, "1", False),
            Row(2, "", "", "New" & n, "2", False).Concat({"k2_action", "insert"}).ToArray(), Row(3, "", "", "", "", False).Concat({"k3_action", "insert"}).ToArray())
        Assert.Contains("Update succeeded", r.Body)
        Assert.Equal({"Changed" & n, "New" & n}, Entries(branch).Select(Function(x) CStr(x("Title"))))
    End Sub

    <Fact>
    Public Sub BadRowIsRefusedAndGridComesBackWithTypedValues()
        Dim n = DateTime.Now.Ticks
        Dim branch = NewBranch("Branch" & n)
        Dim id = NewEntry(branch, "Keep" & n, 1)
        Dim c = SiteClient.LoggedIn("admin", "admin")
        ' Sets the master branch for the posts below.
        c.Get(Page & "?showmaster=CompanyBranch&BranchID=" & branch)

        ' Row 2 has a Sort but no Title, so the whole insert is refused and the good row is not
        ' added either. Both rows come back with the values typed into them.
        Dim r = Grid(c, "gridinsert", Row(1, "", "", "Good" & n, "1", False), Row(2, "", "", "", "7", False))
        Assert.Contains("Please enter required field - Title", r.Body)
        Assert.Contains("value=""Good" & n & """", r.Body)
        Assert.Contains("name=""x2_Sort"" id=""x2_Sort"" size=""6"" value=""7""", r.Body)
        Assert.Equal(1, Entries(branch).Count)

        ' A non-integer Sort refuses the update. The stored title stays Keep, while the typed one
        ' is shown.
        r = Grid(c, "gridupdate", Row(1, CStr(id), "", "Changed" & n, "x", False))
        Assert.Contains("Incorrect integer - Sort", r.Body)
        Assert.Contains("value=""Changed" & n & """", r.Body)
        Assert.Equal("Keep" & n, CStr(Entries(branch)(0)("Title")))

        ' a=cancel leaves grid mode: no input rows, and the stored title is shown.
        r = c.Get(Page & "?a=cancel")
        Assert.DoesNotContain("name=""x1_Title""", r.Body)
        Assert.Contains("Keep" & n, r.Body)
    End Sub

    <Fact>
    Public Sub ListShowsOnlyTheBranchSortedPagedAndPrinted()
        Dim n = DateTime.Now.Ticks
        Dim branch = NewBranch("Branch" & n)
        NewEntry(branch, "B" & n, 1)
        NewEntry(branch, "C" & n, 2)
        NewEntry(branch, "A" & n, 3)
        NewEntry(NewBranch("Other" & n), "Other" & n, 1)
        Dim c = SiteClient.LoggedIn("admin", "admin")
        ' RecPerPage=2 shows the first two by Sort, B (1) and C (2). A (3) falls on the next page,
        ' and the other branch's entry is not listed.
        Dim body = c.Get(Page & "?showmaster=CompanyBranch&BranchID=" & branch & "&RecPerPage=2").Body
        Assert.True(body.IndexOf("B" & n) < body.IndexOf("C" & n))
        Assert.DoesNotContain("A" & n, body)
        Assert.DoesNotContain("Other" & n, body)
        ' start=3 shows the third record, A; the branch and page size are kept from the earlier
        ' request.
        Assert.Contains("A" & n, c.Get(Page & "?start=3").Body)
        ' Sorting by Title descending puts C before B.
        body = c.Get(Page & "?order=Title&ordertype=DESC").Body
        Assert.True(body.IndexOf("C" & n) < body.IndexOf("B" & n))

        ' The print view drops the menu but keeps the branch header and, with 20 per page, all
        ' three entries.
        body = c.Get(Page & "?export=print&RecPerPage=20").Body
        Assert.DoesNotContain("ewMenu", body)
        Assert.Contains("Branch" & n, body)
        Assert.Contains("A" & n, body)
    End Sub

    <Fact>
    Public Sub PermissionsAreKept()
        Dim n = DateTime.Now.Ticks
        Dim branch = NewBranch("Branch" & n)
        Dim id = NewEntry(branch, "Keep" & n, 1)
        ' With mask 8 this user can view the list, but no grid input rows are offered.
        Dim c = SiteClient.LoggedIn(Db.NewUser(Nothing, "CompanyBranchContactDictionary", 8))
        Assert.Contains("Keep" & n, c.Get(Page & "?showmaster=CompanyBranch&BranchID=" & branch).Body)
        Assert.DoesNotContain("name=""x1_Title""", c.Get(Page & "?a=gridadd").Body)
        ' The replies are not checked; only the stored rows matter.
        Grid(c, "gridinsert", Row(1, "", "", "Sneak" & n, "1", False))
        Grid(c, "gridupdate", Row(1, CStr(id), "", "Sneak" & n, "1", False))
        Assert.Equal({"Keep" & n}, Entries(branch).Select(Function(x) CStr(x("Title"))))

        ' A user whose permission is for a different table is sent to login.
        Dim r = SiteClient.LoggedIn(Db.NewUser(Nothing, "Companies", 8)).Get(Page & "?showmaster=CompanyBranch&BranchID=" & branch)
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/login.aspx", r.Location)
    End Sub
End Class
