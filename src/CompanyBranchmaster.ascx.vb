'
' Master record header of the branch contact list (~/Admin/CompanyBranchmaster.ascx). The compiled list
' page creates this class directly, not from the markup, so the control draws the branch itself. The
' list page has loaded the record into the CompanyBranch table object.
'
Public Class CompanyBranchmaster
    Inherits System.Web.UI.UserControl

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        Dim CompanyBranch As AspNetMaker9_Travel_System_Centralized.cCompanyBranch = CType(Page, AspNetMaker9_Travel_System_Centralized).CompanyBranch
        Dim flds() As AspNetMaker9_Travel_System_Centralized.cField = {CompanyBranch.BranchName, CompanyBranch.Phone, CompanyBranch.Address}
        writer.Write("<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable ewTableSeparate"">" & vbCrLf & "<thead><tr class=""ewTableHeader"">")
        For Each fld In flds
            writer.Write("<td>" & fld.FldCaption & "</td>")
        Next
        writer.Write("</tr></thead>" & vbCrLf & "<tbody><tr>")
        For Each fld In flds
            writer.Write("<td" & fld.CellAttributes & "><div" & fld.ViewAttributes & ">" & fld.ListViewValue & "</div></td>")
        Next
        writer.Write("</tr></tbody>" & vbCrLf & "</table>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<br />" & vbCrLf)
    End Sub
End Class
