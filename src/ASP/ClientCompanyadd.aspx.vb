' Builds and renders an add form for one client-company record inside a master page. The
' constructor sets the page's virtual path and, on first construction only, a shared list of the
' files the page depends on. FrameworkInitialize then builds the control tree, which registers a
' content template whose render delegate is __RenderContent, and attaches those dependencies. At
' render time __RenderContent writes client-side validation script, a caption and back link, and a
' posted form with a single ClientID select list, taking captions, values and attributes from
' ClientCompany, Language and ClientCompany_add.
Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class ClientCompanyadd
        Inherits Global.ClientCompanyadd

        ''' <summary>
        ''' Shared fields, so the first instance builds the dependency list and every later instance
        ''' of the page reuses the same object.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Admin/ClientCompanyadd.aspx"
            If Not __initialized Then
                ' New String(5) {} allocates six slots, indices 0 to 5, one for each path assigned
                ' below.
                Dim dependencies As String() = New String(5) {}
                dependencies(0) = "~/Admin/ClientCompanyadd.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/ClientCompanyadd.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' ScriptTimeout is in seconds and is set again on every construction, not only the
            ' first.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
            ' The content control gets no child controls; its whole output comes from this render
            ' delegate writing straight to the HtmlTextWriter.
            __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf __RenderContent))
        End Sub

        Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
            ' The emitted ValidateForm returns true at once when ValidateRequired is false.
            ' Otherwise, with infix empty, it looks up elements named "x_ClientID", which is the
            ' select written below, and reports an error if one exists with no value.
            __w.Write(vbCrLf & _
                "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & _
                "<!--" & vbCrLf & _
                "// Create page object" & vbCrLf & _
                "var ClientCompany_add = new ew_Page(""ClientCompany_add"");" & vbCrLf & _
                "// page properties" & vbCrLf & _
                "ClientCompany_add.PageID = ""add""; // page ID" & vbCrLf & _
                "ClientCompany_add.FormID = ""fClientCompanyadd""; // form ID" & vbCrLf & _
                "var EW_PAGE_ID = ClientCompany_add.PageID; // for backward compatibility" & vbCrLf & _
                "// extend page with ValidateForm function" & vbCrLf & _
                "ClientCompany_add.ValidateForm = function(fobj) {" & vbCrLf & _
                vbTab & "if (!this.ValidateRequired)" & vbCrLf & _
                vbTab & vbTab & "return true; // ignore validation" & vbCrLf & _
                vbTab & "fobj = fobj || this.Form;" & vbCrLf & _
                vbTab & "var infix = """";" & vbCrLf & _
                vbTab & "this.PostAutoSuggest();" & vbCrLf & _
                vbTab & "elm = this.GetElements(""x"" + infix + ""_ClientID"");" & vbCrLf & _
                vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & _
                vbTab & vbTab & "return this.OnError(elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            ' The caption is JS-encoded because it lands inside a double-quoted JavaScript string
            ' literal.
            __w.Write(ew_JsEncode2(ClientCompany.ClientID.FldCaption))
            __w.Write(""");" & vbCrLf & _
                vbCrLf & _
                vbTab & "// Fire Form_CustomValidate event" & vbCrLf & _
                vbTab & "if (!this.Form_CustomValidate(fobj))" & vbCrLf & _
                vbTab & vbTab & "return false;" & vbCrLf & _
                vbTab & "return true;" & vbCrLf & _
                "}" & vbCrLf & _
                vbCrLf & _
                "// extend page with Form_CustomValidate function" & vbCrLf & _
                "ClientCompany_add.Form_CustomValidate = " & vbCrLf & _
                " function(fobj) { // DO NOT CHANGE THIS LINE!" & vbCrLf & _
                vbCrLf & _
                " " & vbTab & "// Your custom validation code here, return false if invalid. " & vbCrLf & _
                " " & vbTab & "return true;" & vbCrLf & _
                " }" & vbCrLf)
            ' Emitted after both functions are defined, so validation is switched on only once the
            ' page object is complete.
            __w.Write(vbCrLf & "ClientCompany_add.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            __w.Write("//-->" & vbCrLf & _
                vbCrLf & _
                "</script>" & vbCrLf & _
                "<p><span id=""ewPageCaption"" class=""aspnetmaker"">")
            __w.Write(Language.Phrase("Add"))
            __w.Write("&nbsp;")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(ClientCompany.TableCaption)
            ' The back link's href is the table's ReturnUrl, written without encoding.
            __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
            __w.Write(ClientCompany.ReturnUrl)
            __w.Write(""">")
            __w.Write(Language.Phrase("GoBack"))
            __w.Write("</a></p>" & vbCrLf)
            ClientCompany_add.ShowPageHeader()
            ClientCompany_add.ShowMessage()
            ' Hidden fields t and a_add post the table name and the action code "A" back with the
            ' form. onSubmit returns ValidateForm's result, so a false result cancels the post.
            __w.Write(vbCrLf & _
                "<form name=""fClientCompanyadd"" id=""fClientCompanyadd"" action=""ClientCompanyadd.aspx"" method=""post"" onSubmit=""return ClientCompany_add.ValidateForm(this);"">" & vbCrLf & _
                "<p>" & vbCrLf & _
                "<input type=""hidden"" name=""t"" id=""t"" value=""ClientCompany"">" & vbCrLf & _
                "<input type=""hidden"" name=""a_add"" id=""a_add"" value=""A"">" & vbCrLf & _
                "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf & _
                "<div class=""ewGridMiddlePanel"">" & vbCrLf & _
                "<table id=""tbl_ClientCompanyadd"" name=""tbl_ClientCompanyadd"" cellspacing=""0"" class=""ewTable ewTableSeparate"">" & vbCrLf)
            ' When ClientID is hidden the whole row is skipped. The script's GetElements lookup
            ' then finds nothing, elm is falsy, and the required check passes.
            If ClientCompany.ClientID.Visible Then
                __w.Write(vbCrLf & vbTab & "<tr id=""r_ClientID""")
                __w.Write(ClientCompany.RowAttributes)
                __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
                __w.Write(ClientCompany.ClientID.FldCaption)
                ' The required-field indicator follows the caption, matching the script's
                ' EnterRequiredField check on the same field.
                __w.Write(Language.Phrase("FieldRequiredIndicator"))
                __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
                __w.Write(ClientCompany.ClientID.CellAttributes)
                __w.Write("><span id=""el_ClientID"">" & vbCrLf & "<select id=""x_ClientID"" name=""x_ClientID""")
                __w.Write(ClientCompany.ClientID.EditAttributes)
                __w.Write(">" & vbCrLf)
                ' Starts true and becomes false once an option matches the current value.
                emptywrk = True
                ' Options are written only when EditValue is an ArrayList. Any other value leaves
                ' the select with no options.
                If ew_IsArrayList(ClientCompany.ClientID.EditValue) Then
                    alwrk = ClientCompany.ClientID.EditValue
                    For i As Integer = 0 To alwrk.Count - 1
                        odwrk = alwrk(i)
                        ' Each row holds the option value at index 0 and the display text at index
                        ' 1. For example, with CurrentValue "7" and rows ("3","A") and ("7","B"),
                        ' only the second option gets selected="selected".
                        If ew_SameStr(odwrk(0), ClientCompany.ClientID.CurrentValue) Then
                            selwrk = " selected=""selected"""
                            emptywrk = False
                        Else
                            selwrk = ""
                        End If
                        __w.Write(vbCrLf & "<option value=""")
                        ' The value is HTML-encoded because it sits inside a double-quoted
                        ' attribute.
                        __w.Write(ew_HtmlEncode(odwrk(0)))
                        __w.Write("""")
                        __w.Write(selwrk)
                        __w.Write(">" & vbCrLf)
                        __w.Write(odwrk(1))
                        __w.Write(vbCrLf & "</option>" & vbCrLf)
                    Next
                End If
                __w.Write(vbCrLf & "</select>" & vbCrLf & "</span>")
                ' CustomMsg is written after the span, so any field message appears beside the
                ' select.
                __w.Write(ClientCompany.ClientID.CustomMsg)
                __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Closes the inner table, panel div and outer grid table in the reverse order of
            ' opening, then starts the submit button.
            __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
            __w.Write(ew_BtnCaption(Language.Phrase("AddBtn")))
            __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
            ClientCompany_add.ShowPageFooter()
            __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "// Write your table-specific startup script here" & vbCrLf & "// document.write(""page loaded"");" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As ClientCompanyadd)
            ' Code page 65001 is UTF-8, set before the master page and content are attached.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            ' Culture is initialized before the content template is registered.
            Me.InitializeCulture()
            ' The template is registered under the id "Content". When the page builds, the master
            ' page places the __BuildControlContent output in that region.
            Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            __BuildControlTree(Me)
            ' Uses the shared list built in the constructor, so the constructor must run first.
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -566518334
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Passes the request unchanged to the base page's processing.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
