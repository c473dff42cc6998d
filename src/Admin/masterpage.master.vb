'
' Master page: the menu, then the content of the page
'
Public Class masterpage
    Inherits System.Web.UI.MasterPage

    ' The printer-friendly page has no menu
    Public ReadOnly Property ShowMenu As Boolean
        Get
            Return AspNetMaker9_Travel_System_Centralized.gsExport <> "print"
        End Get
    End Property
End Class
