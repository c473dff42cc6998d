'
' Menu: the pages of the site
'
Public Class ewmenu
    Inherits System.Web.UI.UserControl

    ' Caption and URL of each menu item
    Public ReadOnly Items As String(,) = {
        {"Companies", "Companylist.aspx"},
        {"Add Agent", "Agentsadd.aspx"},
        {"Add Client Company", "ClientCompanyadd.aspx"},
        {"Add Home Section", "HomeSectionadd.aspx"},
        {"Branch Contact Dictionary", "CompanyBranchContactDictionarylist.aspx"},
        {"User Level Permissions", "UserLevelPermissionslist.aspx"}
    }
End Class
