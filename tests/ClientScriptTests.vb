Imports System.Text.RegularExpressions
Imports Xunit

' The client script that the compiled pages write from the string resource: no script text on the screen
Public Class ClientScriptTests
    <Fact>
    Public Sub ScriptBlocksAreClosedAndDeclareThePageObjectAndItsValidation()
        Dim n = DateTime.Now.Ticks
        Dim branch = Db.Insert("INSERT INTO [dbo].[CompanyBranch] ([CompanyID], [BranchName]) VALUES (1, @p0)", "Branch" & n)
        Dim app = Db.Insert("INSERT INTO [dbo].[Application] ([ApplicationName]) VALUES (@p0)", "App" & n)
        Dim c = SiteClient.LoggedIn("admin", "admin")
        ' Each entry is a URL, the page object's name and, for pages with a form, ValidateForm.
        ' The parts are separated by spaces, and the URLs contain none, so Split gives two or
        ' three parts.
        For Each page In {"Companylist.aspx Company_list", "Applicationdelete.aspx?ApplicationID=" & app & " Application_delete",
                          "HomeSectionadd.aspx HomeSection_add ValidateForm", "CompanyBranchContactDictionarylist.aspx?a=gridadd&showmaster=CompanyBranch&BranchID=" & branch & " CompanyBranchContactDictionary_list ValidateForm"}
            Dim p = page.Split(" "c)
            Dim body = c.Get(p(0)).Body
            ' Each page declares its ew_Page object under the expected name.
            Assert.Contains("var " & p(1) & " = new ew_Page(""" & p(1) & """);", body)
            ' Whitespace is collapsed first so one pattern can match the ValidateForm function up
            ' to its return true and the ValidateRequired flag after it.
            If p.Length > 2 Then Assert.Matches(p(1) & "\.ValidateForm = function\(fobj\) \{.* return true; \} " & p(1) & "\.ValidateRequired = true;", Regex.Replace(body, "\s+", " "))
            ' Equal counts of opening and closing script tags show that no block is left open to
            ' swallow the page.
            Assert.Equal(Regex.Matches(body, "<script").Count, Regex.Matches(body, "</script>").Count)
            ' With the script blocks removed, what is left is the visible page, which must hold
            ' none of the script's text.
            Dim text = Regex.Replace(body, "<script[\s\S]*?</script>", "")
            Assert.DoesNotContain("ValidateRequired", text)
            Assert.DoesNotContain("ew_OnError", text)
        Next
    End Sub
End Class
