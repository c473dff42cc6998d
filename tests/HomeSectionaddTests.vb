Imports System.IO
Imports Xunit

' Adding a home section (HomeSectionadd.aspx): the row is inserted and its photo saved in Admin/uploads/
Public Class HomeSectionaddTests
    ''' <summary>
    ''' SITE_ROOT names the site folder when set. Otherwise the src folder two levels above the test
    ''' binaries is used, and uploads sit under Admin/uploads there.
    ''' </summary>
    Private Shared ReadOnly Uploads As String = Path.Combine(If(Environment.GetEnvironmentVariable("SITE_ROOT"),
        Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "src"))), "Admin", "uploads")

    ''' <summary>
    ''' Counts sections with the given Title_AR; the refused posts expect 0.
    ''' </summary>
    Private Shared Function Count(ByVal title As String) As Integer
        Return CInt(Db.Scalar("SELECT COUNT(*) FROM [dbo].[HomeSection] WHERE [Title_AR] = @p0", title))
    End Function

    <Fact>
    Public Sub AddsSectionWithPhoto()
        Dim title = "Section" & DateTime.Now.Ticks
        Dim photo = title & ".png"
        ' These bytes must be found unchanged in the saved file.
        Dim bytes = New Byte() {137, 80, 78, 71, 1, 2, 3}
        Dim site = SiteClient.LoggedIn("admin", "admin")
        ' PostFile sends the file under x_Photo together with the listed form fields.
        Dim r = site.PostFile("HomeSectionadd.aspx", "x_Photo", photo, bytes, "a_add", "A", "a_Photo", "3", "x_Title_AR", title,
                              "x_Title_EN", "T", "x_LinkAR", "/ar", "x_Sort_AR", "2", "x_Sort_EN", "3", "x_Show_AR", "1", "x_Show_EN", "0")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/HomeSectionlist.aspx", r.Location)
        Dim row = Db.Rows("SELECT * FROM [dbo].[HomeSection] WHERE [Title_AR] = @p0", title).Single()
        ' The row stores the file name as it was posted.
        Assert.Equal(photo, row("Photo"))
        Assert.Equal("/ar", row("LinkAR"))
        Assert.Equal(2, CInt(row("Sort_AR")))
        ' Show_AR posted as 1 reads true, and Show_EN posted as 0 reads false.
        Assert.True(CBool(row("Show_AR")))
        Assert.False(CBool(row("Show_EN")))
        ' The saved file holds exactly the posted bytes; it is then deleted so runs do not leave
        ' files behind.
        Assert.Equal(bytes, File.ReadAllBytes(Path.Combine(Uploads, photo)))
        File.Delete(Path.Combine(Uploads, photo))
        Assert.Contains("Add succeeded", site.Get("HomeSectionadd.aspx").Body)
    End Sub

    <Fact>
    Public Sub RequiredFieldsAndWholeNumberSortsAreChecked()
        Dim site = SiteClient.LoggedIn("admin", "admin")
        ' Only Title_EN is given, and each of the four missing fields gets its own message.
        Dim r = site.Post("HomeSectionadd.aspx", "a_add", "A", "x_Title_EN", "only")
        Assert.Equal(200, r.Status)
        For Each f In {"Title_AR", "LinkAR", "Sort_AR", "Sort_EN"}
            Assert.Contains("Please enter required field - " & f, r.Body)
        Next

        Dim title = "Abc" & DateTime.Now.Ticks
        ' A non-integer Sort_AR refuses the add, and the form comes back with the typed title and
        ' sort.
        r = site.Post("HomeSectionadd.aspx", "a_add", "A", "x_Title_AR", title, "x_LinkAR", "/x", "x_Sort_AR", "abc", "x_Sort_EN", "1")
        Assert.Equal(200, r.Status)
        Assert.Contains("Incorrect integer - Sort_AR", r.Body)
        Assert.Contains("id=""x_Title_AR"" size=""85"" value=""" & title & """", r.Body)
        Assert.Contains("id=""x_Sort_AR"" size=""30"" value=""abc""", r.Body)
        Assert.Equal(0, Count(title))
    End Sub

    <Fact>
    Public Sub UserWithoutAddPermissionDoesNotAdd()
        Dim title = "NoAdd" & DateTime.Now.Ticks
        ' The mask has each listed bit except 1. The post goes to the list and adds nothing.
        Dim site = SiteClient.LoggedIn(Db.NewUser(Nothing, "HomeSection", 2 + 4 + 8 + 16 + 32))
        Dim r = site.Post("HomeSectionadd.aspx", "a_add", "A", "x_Title_AR", title, "x_LinkAR", "/x", "x_Sort_AR", "1", "x_Sort_EN", "1")
        Assert.Equal(302, r.Status)
        Assert.EndsWith("/Admin/HomeSectionlist.aspx", r.Location)
        Assert.Equal(0, Count(title))
    End Sub
End Class
