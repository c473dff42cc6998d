' Renders a page that lists the records picked for deletion in a read-only table and offers a
' Delete button that posts them back. Each request builds a control tree on masterpage.master
' whose "Content" template writes the body through __RenderContent. The body loads a recordset
' through Application_delete, writes one row per record, and echoes every key in RecKeys as a
' hidden key_m field inside a form that posts a_delete=D and t=Application. The constructor fills
' the shared string resource and file dependency list once. FrameworkInitialize then points the
' page at that resource before building the tree, because the render method copies text from it by
' offset.
Imports System.Web
Imports System.Web.UI

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class Applicationdelete
    Inherits Global.Applicationdelete

    ''' <summary>
    ''' Shared across all instances. Once set, later constructions reuse the cached resource and
    ''' dependencies instead of reading them again.
    ''' </summary>
    Private Shared __initialized As Boolean
    Private Shared __stringResource As Object
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' Set before the first-time block, because reading the string resource and wrapping
        ' dependencies happen in the context of this page's virtual path.
        Me.AppRelativeVirtualPath = "~/Admin/Applicationdelete.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' In VB the bound is the last index, so this array holds six paths (0 through 5): the
            ' page, the menu control, the master page and their code files.
            Dim dependencies(5) As String
            dependencies(0) = "~/Admin/Applicationdelete.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/Applicationdelete.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' ScriptTimeout is measured in seconds and is set on every construction, not only the
        ' first.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlContent(ByVal __ctrl As Control)
        ' Installs __RenderContent as the content control's render delegate, so the body is
        ' written only when the master page renders its placeholder.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent))
    End Sub

    Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        ' Copies a block of the shared string resource, given by offset and length, straight to
        ' the writer. It only works after SetStringResourcePointer has run in FrameworkInitialize.
        Me.WriteUTF8ResourceString(__w, 15461, 560, True)
        __w.Write(vbCrLf & "Application_delete.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        Me.WriteUTF8ResourceString(__w, 16021, 346, True)
        ' The recordset is opened here, during rendering, so every later step that reads rows
        ' depends on this call.
        Application_delete.Recordset = Application_delete.LoadRecordset()
        ' With zero or fewer records, the recordset is released before Page_Terminate is handed
        ' the list page's address, so no open reader is left behind on that path.
        If Application_delete.TotalRecs <= 0 Then ' Check trivial delete record and no records in current page
            If Application_delete.Recordset IsNot Nothing Then
                Application_delete.Recordset.Close()
                Application_delete.Recordset.Dispose()
            End If
            Application_delete.Page_Terminate("Applicationlist.aspx") ' Return to list page
        End If
        ' Title: the "Delete" phrase, a non-breaking space, the table-type phrase and the table
        ' caption, followed by a link to ReturnUrl.
        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
        __w.Write(Language.Phrase("Delete"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(Application.TableCaption)
        __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        __w.Write(Application.ReturnUrl)
        __w.Write(""">")
        __w.Write(Language.Phrase("GoBack"))
        __w.Write("</a></p>" & vbCrLf)
        ' Header and message are emitted here, between the title and the form, so any status text
        ' shows above the grid.
        Application_delete.ShowPageHeader()
        Application_delete.ShowMessage()
        ' The form has no action, so it posts back to this page. The hidden t and a_delete fields
        ' are what mark the post as a delete.
        __w.Write(vbCrLf & "<form method=""post"">" & vbCrLf & "<p />" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""Application"" />" & vbCrLf & "<input type=""hidden"" name=""a_delete"" id=""a_delete"" value=""D"" />" & vbCrLf)
        Dim kvalue As Object
        Dim wrkkey As String
        ' One hidden key_m input is written per entry in RecKeys, in that order. Duplicate keys
        ' each get their own field.
        For Each kvalue In Application_delete.RecKeys
            ' Composite keys are joined with commas: {"3","7"} becomes "3,7", while a scalar 5
            ' becomes "5". Either way the value is HTML-encoded before writing.
            If IsArray(kvalue) Then
                wrkkey = String.Join(",", CType(kvalue, String()))
            Else
                wrkkey = Convert.ToString(kvalue)
            End If
            __w.Write(vbCrLf & "<input type=""hidden"" name=""key_m"" id=""key_m"" value=""")
            __w.Write(ew_HtmlEncode(wrkkey))
            __w.Write(""" />" & vbCrLf)
        Next
        ' The outer table, panel and inner table open here. TableCustomInnerHtml is inserted right
        ' after the inner table tag and before the header row.
        __w.Write(vbCrLf & "<table class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & "<div class=""ewGridMiddlePanel"">" & vbCrLf & "<table cellspacing=""0"" class=""ewTable ewTableSeparate"">" & vbCrLf)
        __w.Write(Application.TableCustomInnerHtml)
        ' The header columns follow the same order as the cells written per row in the loop below,
        ' so the two must be changed together.
        __w.Write(vbCrLf & vbTab & "<thead>" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(Application.ApplicationName.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(Application.ApplicationName_EN.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(Application.Show_About.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(Application.Show_Terms.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(Application.Show_FAQ.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(Application.Show_The_Travel_System_Website.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(Application.ViewsAR.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td valign=""top"">")
        __w.Write(Application.ViewsEN.FldCaption)
        __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf & vbTab & "</thead>" & vbCrLf & vbTab & "<tbody>" & vbCrLf)
        ' RecCnt is reset here and counts one per row actually read.
        Application_delete.RecCnt = 0
        While Application_delete.Recordset.Read()
            Application_delete.RecCnt += 1
            ' Attributes are reset before each row, so values from the previous row do not leak
            ' into this one. The row type is set before loading and rendering because RenderRow
            ' runs after it.
            Application.ResetAttrs()
            Application.RowType = EW_ROWTYPE_VIEW ' View record
            ' Values are loaded from the current reader row before RenderRow, and only then are
            ' RowAttributes, CellAttributes and ListViewValue written out.
            Application_delete.LoadRowValues(Application_delete.Recordset)
            Application_delete.RenderRow()
            __w.Write(vbCrLf & vbTab & "<tr")
            __w.Write(Application.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Application.ApplicationName.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(Application.ApplicationName.ViewAttributes)
            __w.Write(">")
            __w.Write(Application.ApplicationName.ListViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Application.ApplicationName_EN.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(Application.ApplicationName_EN.ViewAttributes)
            __w.Write(">")
            __w.Write(Application.ApplicationName_EN.ListViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Application.Show_About.CellAttributes)
            __w.Write(">" & vbCrLf)
            ' The checkbox is ticked only when the current value converts to the exact string "1".
            ' A Nothing value converts to "" and a Boolean True to "True", so both show unticked.
            If Convert.ToString(Application.Show_About.CurrentValue) = "1" Then
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(Application.Show_About.ListViewValue)
                ' The checkbox is disabled, and clicking it resets the form, so the column is
                ' display only and sends nothing when the form is submitted.
                __w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            Else
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(Application.Show_About.ListViewValue)
                __w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            End If
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Application.Show_Terms.CellAttributes)
            __w.Write(">" & vbCrLf)
            If Convert.ToString(Application.Show_Terms.CurrentValue) = "1" Then
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(Application.Show_Terms.ListViewValue)
                __w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            Else
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(Application.Show_Terms.ListViewValue)
                __w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            End If
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Application.Show_FAQ.CellAttributes)
            __w.Write(">" & vbCrLf)
            If Convert.ToString(Application.Show_FAQ.CurrentValue) = "1" Then
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(Application.Show_FAQ.ListViewValue)
                __w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            Else
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(Application.Show_FAQ.ListViewValue)
                __w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            End If
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Application.Show_The_Travel_System_Website.CellAttributes)
            __w.Write(">" & vbCrLf)
            ' Same rule as the other flag columns: only a value of exactly "1" renders as checked.
            If Convert.ToString(Application.Show_The_Travel_System_Website.CurrentValue) = "1" Then
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(Application.Show_The_Travel_System_Website.ListViewValue)
                __w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            Else
                __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                __w.Write(Application.Show_The_Travel_System_Website.ListViewValue)
                __w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
            End If
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Application.ViewsAR.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(Application.ViewsAR.ViewAttributes)
            __w.Write(">")
            __w.Write(Application.ViewsAR.ListViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(Application.ViewsEN.CellAttributes)
            __w.Write(">" & vbCrLf & "<div")
            __w.Write(Application.ViewsEN.ViewAttributes)
            __w.Write(">")
            __w.Write(Application.ViewsEN.ListViewValue)
            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End While
        ' The reader is closed and disposed once every row has been written, before the submit
        ' button and footer.
        Application_delete.Recordset.Close()
        Application_delete.Recordset.Dispose()
        __w.Write(vbCrLf & vbTab & "</tbody>" & vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""Action"" id=""Action"" value=""")
        ' The button caption comes from the "DeleteBtn" phrase, passed through ew_BtnCaption.
        __w.Write(ew_BtnCaption(Language.Phrase("DeleteBtn")))
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        Application_delete.ShowPageFooter()
        ' An empty startup script block is written after the footer. Page-specific JavaScript goes
        ' inside it.
        __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As Applicationdelete)
        ' Sets the response code page before the master page and culture are applied.
        __ctrl.CodePage = 65001
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' The "Content" name must match a ContentPlaceHolder in masterpage.master, or the body is
        ' never rendered.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim parser As IParserAccessor = __ctrl
        ' Adds a literal line break as a direct child of the page.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' Must run before __BuildControlTree, because the content renderer reads from this
        ' resource pointer. Offset 0 means offsets in the render method count from the start of
        ' the resource.
        Me.SetStringResourcePointer(__stringResource, 0)
        __BuildControlTree(Me)
        ' Registers the cached page, master and control files as dependencies of this page.
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return -1213791805
    End Function

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        ' Adds nothing to the base request handling.
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
