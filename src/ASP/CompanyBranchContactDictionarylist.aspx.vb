Imports System.Data
Imports System.Web
Imports System.Web.UI
Imports AspNetMaker9_Travel_System_Centralized

Namespace ASP
''' <summary>
''' Page class built on Global.CompanyBranchContactDictionarylist. Members used here without
''' qualification come from that base class or from the imported namespace:
''' CompanyBranchContactDictionary, CompanyBranchContactDictionary_list, Security, Language, ObjForm
''' and the ew_ helpers. The constructor fills the shared resource and dependency fields once.
''' FrameworkInitialize then points each instance at the resource, builds the control tree and
''' registers the dependencies. At render time the master page's Content placeholder draws
''' everything through __RenderContent.
''' </summary>
<System.Runtime.CompilerServices.CompilerGlobalScope()>
Public Class CompanyBranchContactDictionarylist
    Inherits Global.CompanyBranchContactDictionarylist

    ''' <summary>
    ''' Shared by every instance in the application domain. It becomes True only after both the
    ''' resource and the dependency list are stored. If either step throws first, the next instance
    ''' constructed tries the whole load again.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds what ReadStringResource returned. FrameworkInitialize passes it to
    ''' SetStringResourcePointer on each request. Each WriteUTF8ResourceString call in
    ''' __RenderContent copies a slice of it by offset and length, so those offsets only make sense
    ''' against this one resource.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Wrapped form of the eight dependency paths. It is built once and then passed to
    ''' AddWrappedFileDependencies by the FrameworkInitialize of every instance.
    ''' </summary>
    Private Shared __fileDependencies As Object

    ''' <summary>
    ''' ASP.NET creates a new page instance for each request, so this runs once per request. The
    ''' one-time shared setup happens only in the first construction in the application domain, and
    ''' the script timeout below is set in every construction.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        ' MasterPageFile is the relative name masterpage.master, which ASP.NET resolves against
        ' this path. That gives ~/Admin/masterpage.master, the same file listed among the
        ' dependencies. Changing this path without moving those files breaks that resolution.
        Me.AppRelativeVirtualPath = "~/Admin/CompanyBranchContactDictionarylist.aspx"
        ' The resource block and dependency list are loaded once per application domain into
        ' shared fields and reused by every instance.
        If Not __initialized Then
            ' The resource is read before the dependency list is built, so it is already stored by
            ' the time __initialized is set.
            __stringResource = Me.ReadStringResource()
            ' A change to any of these eight files makes ASP.NET rebuild the page. A new user
            ' control or code file used here belongs in this list, with the array size raised to
            ' match.
            Dim dependencies() As String = New String(7) {}
            dependencies(0) = "~/Admin/CompanyBranchContactDictionarylist.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/CompanyBranchContactDictionarylist.aspx.vb"
            dependencies(6) = "~/Admin/CompanyBranchmaster.ascx"
            dependencies(7) = "~/Admin/CompanyBranchmaster.ascx.vb"
            ' GetWrappedFileDependencies takes the array as a whole. Every slot up to the declared
            ' size must hold a path, or an empty slot is passed along with the real ones.
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' ScriptTimeout is measured in seconds. It is set again in each construction, so each
        ' request handled by this page gets the same value.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Creates the CompanyBranchmaster control that __RenderContent draws under the master record
    ''' heading. It stores the control in the MasterTable_CompanyBranch field and returns it to
    ''' __BuildControlContent, its only caller, which adds it to the content container.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Function __BuildControlMasterTable_CompanyBranch() As CompanyBranchmaster
        ' The control is stored in MasterTable_CompanyBranch before its ID is set and is
        ' initialized as part of this page.
        Dim ctrl As CompanyBranchmaster = New CompanyBranchmaster()
        MasterTable_CompanyBranch = ctrl
        ' InitializeAsUserControl is the UserControl call for controls created in code rather than
        ' from markup. It is given this page before the control is added to any container, so the
        ' control is set up before it joins the tree.
        ctrl.InitializeAsUserControl(Me.Page)
        ' A user control is a naming container, so this ID becomes part of the client IDs of the
        ' elements it renders. Any script or style that addresses those elements depends on this
        ' value staying the same.
        ctrl.ID = "MasterTable_CompanyBranch"
        Return ctrl
    End Function

    ''' <summary>
    ''' Template method for the master page's Content placeholder, called through the
    ''' CompiledTemplateBuilder registered in __BuildControlTree with the placeholder's container as
    ''' __ctrl. It adds exactly one parsed child and then hands all rendering of the container to
    ''' __RenderContent. Because of that hand-over, the child's output appears only at the point
    ''' where that method renders it.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControlContent(ByVal __ctrl As Control)
        Dim masterTable As CompanyBranchmaster = Me.__BuildControlMasterTable_CompanyBranch()
        Dim parser As IParserAccessor = __ctrl
        ' Adding the control through IParserAccessor treats it like a child parsed from markup. It
        ' therefore goes through the page lifecycle as a normal child, even though its output is
        ' written by hand in __RenderContent.
        parser.AddParsedSubObject(masterTable)
        ' The content is drawn by __RenderContent, not by the child controls. Parsed children
        ' appear only where that method calls RenderControl.
        __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__RenderContent))
    End Sub

    ''' <summary>
    ''' Writes the whole content area in one pass, in this order: client validation script, master
    ''' record header, record range setup, title and messages, upper panel, grid header, data rows,
    ''' template row, grid hidden fields, reader cleanup, lower panel, footer. The order matters
    ''' because later steps read what earlier ones set. StartRec, DisplayRecs and TotalRecs feed the
    ''' pager and StopRec, the row loop leaves KeyCount for the hidden key_count, and the Pager made
    ''' in the upper panel is reused by the lower one.
    ''' </summary>
    Private Sub __RenderContent(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
        __w.Write(vbCrLf)
        ' The validation script is written only for the screen view, never for an export. Field
        ' captions and the Sort error message sit inside JavaScript string literals, hence
        ' ew_JsEncode2. LanguageID, Title and Sort are required, and Sort must be an integer unless its input
        ' is hidden.
        If ew_Empty(CompanyBranchContactDictionary.Export) Then
            ' Copies the resource slice at the given offset and length. The caption written next
            ' lands inside a script string that this slice leaves open, and the literal after it
            ' closes that string and call. This slice, the captions and the literals therefore
            ' form one script, and none of them can be moved or dropped on its own.
            Me.WriteUTF8ResourceString(__w, 9702, 1263, True)
            __w.Write(ew_JsEncode2(CompanyBranchContactDictionary.LanguageID.FldCaption))
            ' Each literal of this kind closes the previous message with a quote, bracket and
            ' semicolon. It then looks up the next input as x + infix + field name and opens that
            ' field's required-field message, which the following caption completes. The names
            ' have the same x, middle part, field shape as the grid inputs, for example x3_Title,
            ' so renaming a grid input means changing the name here as well.
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Title""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(ew_JsEncode2(CompanyBranchContactDictionary.Title.FldCaption))
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
            __w.Write(ew_JsEncode2(CompanyBranchContactDictionary.Sort.FldCaption))
            ' This second check on Sort also runs when the required check passed. A non-empty
            ' value that fails ew_CheckInteger reports Sort's FldErrMsg, which the next write
            ' places inside the string opened here, instead of the required-field phrase.
            __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort""];" & vbCrLf & vbTab & vbTab & "if (elm && elm.type != ""hidden"" && !ew_CheckInteger(elm.value)) // skip hidden field" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, """)
            __w.Write(ew_JsEncode2(CompanyBranchContactDictionary.Sort.FldErrMsg))
            ' Closes the Sort error message by continuing the script from the resource.
            Me.WriteUTF8ResourceString(__w, 10965, 1571, True)
            ' Sets ValidateRequired on the client object CompanyBranchContactDictionary_list. The
            ' grid's insert and save links pass this same object to ew_SubmitForm.
            __w.Write(vbCrLf & "CompanyBranchContactDictionary_list.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
            Me.WriteUTF8ResourceString(__w, 12536, 1328, True)
        End If
        ' The branch header appears on screen and in print, never in other export formats. It also
        ' needs an active master filter for CompanyBranch and a master record that exists.
        If ew_Empty(CompanyBranchContactDictionary.Export) OrElse CompanyBranchContactDictionary.Export = "print" Then
            ' Set before any of the master checks, so on screen and in print the return URL is
            ' CompanyBranchlist.aspx even when no header is drawn. The back link inside the header
            ' is the only place in this method that writes it out.
            gsMasterReturnUrl = "CompanyBranchlist.aspx"
            ' Both conditions must hold: DbMasterFilter must be non-empty, and CurrentMasterTable
            ' must be CompanyBranch, the only master table this page draws a header for.
            ' MasterRecordExists is tested next, before anything is written. A set filter whose
            ' record no longer exists therefore draws no header at all.
            If CompanyBranchContactDictionary_list.DbMasterFilter <> "" AndAlso CompanyBranchContactDictionary.CurrentMasterTable = "CompanyBranch" Then
                If CompanyBranchContactDictionary_list.MasterRecordExists Then
                    If CompanyBranchContactDictionary.CurrentMasterTable = CompanyBranchContactDictionary.TableVar Then gsMasterReturnUrl &= "?showmaster="
                    __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"">")
                    ' The phrase and the table caption are written back to back with no separator,
                    ' so any spacing between them has to come from the phrase text itself.
                    __w.Write(Language.Phrase("MasterRecord"))
                    __w.Write(CompanyBranch.TableCaption)
                    __w.Write(vbCrLf & "&nbsp;&nbsp;")
                    ' When the master header is shown, the export options sit in it rather than in
                    ' the table title.
                    CompanyBranchContactDictionary_list.ExportOptions.Render("body")
                    __w.Write(vbCrLf & "</p>" & vbCrLf)
                    If ew_Empty(CompanyBranchContactDictionary.Export) Then
                        ' The back link is kept out of print output and appears only on the screen
                        ' view, although the header around it is also printed.
                        __w.Write(vbCrLf & "<p class=""aspnetmaker""><a href=""")
                        __w.Write(gsMasterReturnUrl)
                        __w.Write(""">")
                        __w.Write(Language.Phrase("BackToMasterPage"))
                        __w.Write("</a></p>" & vbCrLf)
                    End If
                    ' Controls(0) is the CompanyBranchmaster added in __BuildControlContent, the
                    ' only child given to this container. Adding another child ahead of it would
                    ' render a different control here.
                    parameterContainer.Controls(0).RenderControl(__w)
                    __w.Write(vbCrLf)
                End If
            End If
        End If
        ' gridadd reads nothing from the database. It shows GridAddRowCount blank rows starting at
        ' 1, and TotalRecs is set to that count so the table and the row loop still run. Example:
        ' GridAddRowCount 5 gives StartRec 1, TotalRecs 5 and StopRec 5.
        If CompanyBranchContactDictionary.CurrentAction = "gridadd" Then
            CompanyBranchContactDictionary_list.StartRec = 1
            CompanyBranchContactDictionary_list.DisplayRecs = CompanyBranchContactDictionary.GridAddRowCount
            CompanyBranchContactDictionary_list.TotalRecs = CompanyBranchContactDictionary_list.DisplayRecs
            CompanyBranchContactDictionary_list.StopRec = CompanyBranchContactDictionary_list.DisplayRecs
        Else
            ' TotalRecs is read right after this call, so it must already hold the record count
            ' when LoadRecordset returns. The reader is used forward only: the rows of earlier
            ' pages are skipped with Read before the row loop, and the reader is closed once the
            ' grid is written.
            CompanyBranchContactDictionary_list.Recordset = CompanyBranchContactDictionary_list.LoadRecordset()
            CompanyBranchContactDictionary_list.StartRec = 1
            ' A DisplayRecs of 0 or less shows every record on one page.
            If CompanyBranchContactDictionary_list.DisplayRecs <= 0 Then CompanyBranchContactDictionary_list.DisplayRecs = CompanyBranchContactDictionary_list.TotalRecs
            ' SetUpStartRec is skipped only when exporting all records, which leaves StartRec at
            ' 1.
            If Not CompanyBranchContactDictionary.ExportAll OrElse ew_Empty(CompanyBranchContactDictionary.Export) Then CompanyBranchContactDictionary_list.SetUpStartRec()
        End If
        __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        ' The table caption follows the TblTypeTABLE phrase directly, in the same way the master
        ' header joins its phrase and caption.
        __w.Write(CompanyBranchContactDictionary.TableCaption)
        __w.Write(vbCrLf)
        ' Export options go in the title only when no master table is set. If a master table is
        ' set but its header was not shown, for example because its record is missing, export
        ' options appear nowhere.
        If ew_Empty(CompanyBranchContactDictionary.CurrentMasterTable) Then
            __w.Write(vbCrLf & "&nbsp;&nbsp;")
            CompanyBranchContactDictionary_list.ExportOptions.Render("body")
        End If
        __w.Write(vbCrLf & "</p>" & vbCrLf)
        ' Neither call takes the writer. Both run after the title paragraph and before the grid's
        ' outer table is opened.
        CompanyBranchContactDictionary_list.ShowPageHeader()
        CompanyBranchContactDictionary_list.ShowMessage()
        ' The outer table opened here is closed only after the lower panel. Every branch in
        ' between must therefore keep its own tags balanced inside this one cell.
        __w.Write(vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf)
        ' The upper panel (pager, records per page and action links) appears only on screen.
        If ew_Empty(CompanyBranchContactDictionary.Export) Then
            __w.Write(vbCrLf & "<div class=""ewGridUpperPanel"">" & vbCrLf)
            ' Paging is not offered during gridadd or gridedit, so the grid stays on the rows
            ' being entered.
            If CompanyBranchContactDictionary.CurrentAction <> "gridadd" AndAlso CompanyBranchContactDictionary.CurrentAction <> "gridedit" Then
                ' The pager form has no action or method, so the browser submits it by GET to the
                ' current URL. That is how pageno, t and RecPerPage reach the server.
                __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                ' Pager is built once from StartRec, DisplayRecs and TotalRecs and reused by the
                ' lower panel, so both show the same page.
                If CompanyBranchContactDictionary_list.Pager Is Nothing Then CompanyBranchContactDictionary_list.Pager = New cPrevNextPager(CompanyBranchContactDictionary_list.StartRec, CompanyBranchContactDictionary_list.DisplayRecs, CompanyBranchContactDictionary_list.TotalRecs)
                ' With no records, a message replaces the pager. It is a prompt when SearchWhere
                ' is exactly "0=101", "no records" otherwise, and "no permission" without list
                ' rights.
                If CompanyBranchContactDictionary_list.Pager.RecordCount > 0 Then
                    __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                    __w.Write(Language.Phrase("Page"))
                    __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                    ' An enabled button is a link to the record number in its Start. A disabled
                    ' button is a greyed image with the same alt text and no link, so it cannot be
                    ' followed.
                    If CompanyBranchContactDictionary_list.Pager.FirstButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        ' PageUrl is written directly in front of start= and a=cancel, so it must
                        ' already end with ? or &.
                        __w.Write(CompanyBranchContactDictionary_list.PageUrl)
                        ' Example: a PageUrl of list.aspx? and a FirstButton.Start of 1 give the
                        ' link list.aspx?start=1. The previous, next and last buttons build their
                        ' links the same way.
                        __w.Write("start=")
                        __w.Write(CompanyBranchContactDictionary_list.Pager.FirstButton.Start)
                        __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerFirst"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerFirst"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                    If CompanyBranchContactDictionary_list.Pager.PrevButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(CompanyBranchContactDictionary_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(CompanyBranchContactDictionary_list.Pager.PrevButton.Start)
                        __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerPrevious"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerPrevious"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    ' The page number box is the only text input in this GET form. Typing a number
                    ' and pressing Enter therefore submits it together with the hidden t field.
                    __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                    __w.Write("pageno")
                    __w.Write(""" id=""")
                    __w.Write("pageno")
                    __w.Write(""" value=""")
                    __w.Write(CompanyBranchContactDictionary_list.Pager.CurrentPage)
                    __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                    If CompanyBranchContactDictionary_list.Pager.NextButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(CompanyBranchContactDictionary_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(CompanyBranchContactDictionary_list.Pager.NextButton.Start)
                        __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerNext"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerNext"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                    If CompanyBranchContactDictionary_list.Pager.LastButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(CompanyBranchContactDictionary_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(CompanyBranchContactDictionary_list.Pager.LastButton.Start)
                        __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerLast"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerLast"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                    __w.Write(Language.Phrase("Of"))
                    __w.Write("&nbsp;")
                    ' PageCount, FromIndex, ToIndex and RecordCount all come from the pager built
                    ' from StartRec, DisplayRecs and TotalRecs. The pager line and the rows drawn
                    ' below agree only while those three values stay as they were when the pager
                    ' was made.
                    __w.Write(CompanyBranchContactDictionary_list.Pager.PageCount)
                    __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                    __w.Write(Language.Phrase("Record"))
                    __w.Write("&nbsp;")
                    __w.Write(CompanyBranchContactDictionary_list.Pager.FromIndex)
                    __w.Write("&nbsp;")
                    __w.Write(Language.Phrase("To"))
                    __w.Write("&nbsp;")
                    __w.Write(CompanyBranchContactDictionary_list.Pager.ToIndex)
                    __w.Write("&nbsp;")
                    __w.Write(Language.Phrase("Of"))
                    __w.Write("&nbsp;")
                    __w.Write(CompanyBranchContactDictionary_list.Pager.RecordCount)
                    __w.Write("</span>" & vbCrLf)
                Else
                    ' Without list rights, the NoPermission phrase replaces both record messages,
                    ' whatever SearchWhere holds.
                    If Security.CanList Then
                        If CompanyBranchContactDictionary_list.SearchWhere = "0=101" Then
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("EnterSearchCriteria"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("NoRecord"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        End If
                    Else
                        __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("NoPermission"))
                        __w.Write("</span>" & vbCrLf & vbTab)
                    End If
                End If
                __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                ' The message above tests the pager's RecordCount, while this box tests TotalRecs.
                ' The records-per-page box is written only when there is at least one record.
                If CompanyBranchContactDictionary_list.TotalRecs > 0 Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                    __w.Write(Language.Phrase("RecordsPerPage"))
                    ' Changing the select submits the pager form at once, with RecPerPage and the
                    ' hidden table name t.
                    __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""CompanyBranchContactDictionary"" />" & vbCrLf & "<select name=""")
                    __w.Write("RecPerPage")
                    __w.Write(""" id=""")
                    __w.Write("RecPerPage")
                    __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                    ' Only 20, 50 and 100 are offered. Any other DisplayRecs leaves no option
                    ' selected, and the browser then shows 20.
                    If CompanyBranchContactDictionary_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                    __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                    If CompanyBranchContactDictionary_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                    __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                    If CompanyBranchContactDictionary_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                    __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                End If
                __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
            End If
            __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
            ' Outside the grid modes the panel offers links that enter gridadd or gridedit. Inside
            ' those modes it offers blank-row, insert or save, and cancel links instead, so entry
            ' links and in-grid links never appear together.
            If CompanyBranchContactDictionary.CurrentAction <> "gridadd" AndAlso CompanyBranchContactDictionary.CurrentAction <> "gridedit" Then
                ' The add and grid-add links need add rights.
                If Security.CanAdd Then
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                    ' The single add link and the grid add link are shown or hidden together by
                    ' the one CanAdd test. Their targets, AddUrl and GridAddUrl, come from the
                    ' page object.
                    __w.Write(CompanyBranchContactDictionary_list.AddUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("AddLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(CompanyBranchContactDictionary_list.GridAddUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("GridAddLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
                ' The grid edit link needs edit rights and at least one record.
                If Security.CanEdit AndAlso CompanyBranchContactDictionary_list.TotalRecs > 0 Then
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(CompanyBranchContactDictionary_list.GridEditUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("GridEditLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
            Else
                ' Within this branch CurrentAction is gridadd or gridedit, so exactly one of the
                ' two blocks below runs. The blocks differ in the link caption, GridInsertLink or
                ' GridSaveLink, and in whether AddBlankRow also needs CanAdd.
                If CompanyBranchContactDictionary.CurrentAction = "gridadd" Then
                    ' In gridadd, AddBlankRow depends on AllowAddDeleteRow alone; in gridedit it
                    ' also needs add rights.
                    If CompanyBranchContactDictionary.AllowAddDeleteRow Then
                        __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""javascript:void(0);"" onclick=""ew_AddGridRow(this);"">")
                        __w.Write(Language.Phrase("AddBlankRow"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                    End If
                    ' Insert and save both submit fCompanyBranchContactDictionarylist through
                    ' ew_SubmitForm, checked by the client object
                    ' CompanyBranchContactDictionary_list. Cancel reloads the page with a=cancel.
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href="""" onclick=""return ew_SubmitForm(CompanyBranchContactDictionary_list, ew_GetForm('fCompanyBranchContactDictionarylist'));"">")
                    __w.Write(Language.Phrase("GridInsertLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(CompanyBranchContactDictionary_list.PageUrl)
                    ' Cancel is a plain link, so it posts none of the grid values. The page is
                    ' simply requested again with a=cancel appended to PageUrl.
                    __w.Write("a=cancel"">")
                    __w.Write(Language.Phrase("GridCancelLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
                If CompanyBranchContactDictionary.CurrentAction = "gridedit" Then
                    If CompanyBranchContactDictionary.AllowAddDeleteRow AndAlso Security.CanAdd Then
                        __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""javascript:void(0);"" onclick=""ew_AddGridRow(this);"">")
                        __w.Write(Language.Phrase("AddBlankRow"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href="""" onclick=""return ew_SubmitForm(CompanyBranchContactDictionary_list, ew_GetForm('fCompanyBranchContactDictionarylist'));"">")
                    __w.Write(Language.Phrase("GridSaveLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(CompanyBranchContactDictionary_list.PageUrl)
                    __w.Write("a=cancel"">")
                    __w.Write(Language.Phrase("GridCancelLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
            End If
            __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
        End If
        ' This slice is written on every view, exports included, between the panel and the grid.
        Me.WriteUTF8ResourceString(__w, 13864, 276, True)
        ' The table, its rows and the extra $rowindex$ row are written only when TotalRecs is
        ' above 0. In gridadd, TotalRecs is GridAddRowCount, so a count of 0 shows no grid.
        If CompanyBranchContactDictionary_list.TotalRecs > 0 Then
            ' The data-row attributes name the CSS classes for highlighted, selected and edited
            ' rows.
            __w.Write(vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
            ' TableCustomInnerHtml is written as it stands between the table tag and the thead.
            ' Anything it holds therefore appears ahead of the header row.
            __w.Write(CompanyBranchContactDictionary.TableCustomInnerHtml)
            __w.Write(vbCrLf & "<thead><!-- Table header -->" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf)
            ' List options are rendered before the header so their left and right header cells
            ' line up with the option cells drawn in each row.
            CompanyBranchContactDictionary_list.RenderListOptions()
            CompanyBranchContactDictionary_list.ListOptions.Render("header", "left")
            ' Header cells and body cells use the same order and the same Visible tests:
            ' LanguageID, Title, Details, Sort, Show, UserID_Add, Date_Add, UserID_Edit,
            ' Date_Edit. A column that is added, removed or moved here must change the same way in
            ' the data rows and in the template row. Otherwise cells shift under the wrong
            ' headers.
            If CompanyBranchContactDictionary.LanguageID.Visible Then
                ' An empty SortUrl marks the column as not sortable: it gets a plain caption and
                ' no mousedown handler.
                If CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.LanguageID) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(CompanyBranchContactDictionary.LanguageID.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    ' SortUrl is called twice, once for the test and once to write it. It is
                    ' written inside a single-quoted script string within a double-quoted
                    ' attribute, so its value must not contain either quote unescaped.
                    __w.Write(CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.LanguageID))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(CompanyBranchContactDictionary.LanguageID.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    ' The arrow appears only for a Sort of ASC or DESC; any other value shows no
                    ' arrow.
                    If CompanyBranchContactDictionary.LanguageID.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf CompanyBranchContactDictionary.LanguageID.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            If CompanyBranchContactDictionary.Title.Visible Then
                If CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.Title) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(CompanyBranchContactDictionary.Title.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.Title))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(CompanyBranchContactDictionary.Title.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If CompanyBranchContactDictionary.Title.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf CompanyBranchContactDictionary.Title.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            If CompanyBranchContactDictionary.Details.Visible Then
                If CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.Details) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(CompanyBranchContactDictionary.Details.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.Details))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(CompanyBranchContactDictionary.Details.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If CompanyBranchContactDictionary.Details.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf CompanyBranchContactDictionary.Details.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            If CompanyBranchContactDictionary.Sort.Visible Then
                If CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.Sort) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(CompanyBranchContactDictionary.Sort.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.Sort))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(CompanyBranchContactDictionary.Sort.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    ' Sort.Sort is the sort direction of the field named Sort, the same property
                    ' that LanguageID.Sort is for LanguageID. The field's name and the property's
                    ' name only happen to match.
                    If CompanyBranchContactDictionary.Sort.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf CompanyBranchContactDictionary.Sort.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            If CompanyBranchContactDictionary.Show.Visible Then
                If CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.Show) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(CompanyBranchContactDictionary.Show.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.Show))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(CompanyBranchContactDictionary.Show.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If CompanyBranchContactDictionary.Show.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf CompanyBranchContactDictionary.Show.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            ' The audit columns UserID_Add, Date_Add, UserID_Edit and Date_Edit get sortable
            ' headers just like the editable columns, although the grid gives them no inputs.
            If CompanyBranchContactDictionary.UserID_Add.Visible Then
                If CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.UserID_Add) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(CompanyBranchContactDictionary.UserID_Add.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.UserID_Add))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(CompanyBranchContactDictionary.UserID_Add.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If CompanyBranchContactDictionary.UserID_Add.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf CompanyBranchContactDictionary.UserID_Add.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            If CompanyBranchContactDictionary.Date_Add.Visible Then
                If CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.Date_Add) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(CompanyBranchContactDictionary.Date_Add.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.Date_Add))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(CompanyBranchContactDictionary.Date_Add.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If CompanyBranchContactDictionary.Date_Add.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf CompanyBranchContactDictionary.Date_Add.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            If CompanyBranchContactDictionary.UserID_Edit.Visible Then
                If CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.UserID_Edit) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(CompanyBranchContactDictionary.UserID_Edit.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.UserID_Edit))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(CompanyBranchContactDictionary.UserID_Edit.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If CompanyBranchContactDictionary.UserID_Edit.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf CompanyBranchContactDictionary.UserID_Edit.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            If CompanyBranchContactDictionary.Date_Edit.Visible Then
                If CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.Date_Edit) = "" Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                    __w.Write(CompanyBranchContactDictionary.Date_Edit.FldCaption)
                    __w.Write("</td>" & vbCrLf & vbTab)
                Else
                    __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                    __w.Write(CompanyBranchContactDictionary.SortUrl(CompanyBranchContactDictionary.Date_Edit))
                    __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                    __w.Write(CompanyBranchContactDictionary.Date_Edit.FldCaption)
                    __w.Write("</td><td style=""width: 10px;"">")
                    If CompanyBranchContactDictionary.Date_Edit.Sort = "ASC" Then
                        __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                    ElseIf CompanyBranchContactDictionary.Date_Edit.Sort = "DESC" Then
                        __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                    End If
                    __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                End If
            End If
            ' The right-hand list option header cells close the header row. They match the
            ' right-hand option cells written last in each data row and in the template row.
            CompanyBranchContactDictionary_list.ListOptions.Render("header", "right")
            __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf)
            ' StopRec is the number of the last record to draw. Exporting all draws every record.
            ' Otherwise it is the end of the current page, capped at TotalRecs. Example: StartRec
            ' 21 and DisplayRecs 20 give 40 when TotalRecs is 100, and 30 when TotalRecs is 30.
            If CompanyBranchContactDictionary.ExportAll AndAlso ew_NotEmpty(CompanyBranchContactDictionary.Export) Then
                CompanyBranchContactDictionary_list.StopRec = CompanyBranchContactDictionary_list.TotalRecs
            ElseIf CompanyBranchContactDictionary_list.TotalRecs > CompanyBranchContactDictionary_list.StartRec + CompanyBranchContactDictionary_list.DisplayRecs - 1 Then
                CompanyBranchContactDictionary_list.StopRec = CompanyBranchContactDictionary_list.StartRec + CompanyBranchContactDictionary_list.DisplayRecs - 1
            Else
                CompanyBranchContactDictionary_list.StopRec = CompanyBranchContactDictionary_list.TotalRecs
            End If
            ' key_count is read while ObjForm.Index is 0; the per-row fields are read later with
            ' Index set to the row number. On a grid post (gridadd, gridedit or F) the posted
            ' count replaces StopRec. The number of rows drawn then follows what the browser sent,
            ' not the page size.
            If ObjForm IsNot Nothing Then
                ObjForm.Index = 0
                ' This only applies when key_count was posted. A first visit to gridedit keeps the
                ' page-based StopRec computed above.
                If ObjForm.HasValue("key_count") AndAlso (CompanyBranchContactDictionary.CurrentAction = "gridadd" OrElse CompanyBranchContactDictionary.CurrentAction = "gridedit" OrElse CompanyBranchContactDictionary.CurrentAction = "F") Then
                    ' The posted text is converted before use. KeyCount set here is overwritten
                    ' inside the row loop, so only StopRec keeps the posted count.
                    CompanyBranchContactDictionary_list.KeyCount = ew_ConvertToInt(ObjForm.GetValue("key_count"))
                    CompanyBranchContactDictionary_list.StopRec = CompanyBranchContactDictionary_list.KeyCount
                End If
            End If
            If CompanyBranchContactDictionary_list.Recordset IsNot Nothing AndAlso CompanyBranchContactDictionary_list.Recordset.HasRows Then
                ' Moves the reader past the records of earlier pages. If the recordset holds fewer
                ' than StartRec - 1 rows, RecCnt stops short, and the loop below counts on to
                ' StartRec without reading before it draws a row.
                For skipIndex As Integer = 1 To CompanyBranchContactDictionary_list.StartRec - 1
                    If CompanyBranchContactDictionary_list.Recordset.Read() Then
                        CompanyBranchContactDictionary_list.RecCnt += 1
                    End If
                Next
            ElseIf Not CompanyBranchContactDictionary.AllowAddDeleteRow AndAlso CompanyBranchContactDictionary_list.StopRec = 0 Then
                CompanyBranchContactDictionary_list.StopRec = CompanyBranchContactDictionary.GridAddRowCount
            End If
            ' An aggregate-init render pass is made once, after clearing attributes, before any
            ' data row. Each data row then sets its own RowType and calls ResetAttrs again, so
            ' nothing from this pass carries into the rows.
            CompanyBranchContactDictionary.RowType = EW_ROWTYPE_AGGREGATEINIT
            CompanyBranchContactDictionary.ResetAttrs()
            CompanyBranchContactDictionary_list.RenderRow()
            ' RowCnt numbers the drawn rows from 1 and names the row anchors. In gridadd and
            ' gridedit, RowIndex restarts at 0 so the first row's inputs are numbered 1 (x1_Title,
            ' o1_Title). The same numbers are used as ObjForm.Index when the posted rows are read
            ' back.
            CompanyBranchContactDictionary_list.RowCnt = 0
            If CompanyBranchContactDictionary.CurrentAction = "gridadd" Then CompanyBranchContactDictionary_list.RowIndex = 0
            If CompanyBranchContactDictionary.CurrentAction = "gridedit" Then CompanyBranchContactDictionary_list.RowIndex = 0
            Dim recordsetEof As Boolean = False
            ' RecCnt counts records taken from the recordset, including the ones skipped for
            ' earlier pages, and the loop ends when it reaches StopRec. Example: with StartRec 41,
            ' DisplayRecs 20 and TotalRecs 55, StopRec is 55. The skip loop brings RecCnt to 40,
            ' so this loop runs 15 times and draws records 41 to 55.
            While CompanyBranchContactDictionary_list.RecCnt < CompanyBranchContactDictionary_list.StopRec
                ' In gridadd no recordset is loaded at the top of the page, so nothing is read
                ' here and every pass becomes a blank row. Otherwise, once Read returns False,
                ' recordsetEof stays True and Read is not called again. Each pass still counts
                ' toward RecCnt, so the loop always runs on to StopRec.
                If CompanyBranchContactDictionary.CurrentAction <> "gridadd" AndAlso Not recordsetEof Then recordsetEof = Not CompanyBranchContactDictionary_list.Recordset.Read()
                CompanyBranchContactDictionary_list.RecCnt += 1
                ' A record is drawn only once its number reaches StartRec. In gridadd RecCnt
                ' starts at 0 and StartRec is 1, so every pass draws a row.
                If CompanyBranchContactDictionary_list.RecCnt >= CompanyBranchContactDictionary_list.StartRec Then
                    ' RowCnt, and in grid modes RowIndex, advance before the delete test further
                    ' down. A row left out as deleted still uses up its number. Later rows
                    ' therefore keep the numbers they were posted with, and their input names stay
                    ' in step with the Index that ObjForm reads.
                    CompanyBranchContactDictionary_list.RowCnt += 1
                    ' F is included here with gridadd and gridedit, but RowIndex is reset to 0
                    ' only for those two. On an F pass the numbering continues from whatever value
                    ' RowIndex already holds.
                    If CompanyBranchContactDictionary.CurrentAction = "gridadd" OrElse CompanyBranchContactDictionary.CurrentAction = "gridedit" OrElse CompanyBranchContactDictionary.CurrentAction = "F" Then
                        ' RowIndex is converted on each use because it is not held as a plain
                        ' integer. After the loop it is set to the text "$rowindex$".
                        CompanyBranchContactDictionary_list.RowIndex = ew_ConvertToInt(CompanyBranchContactDictionary_list.RowIndex) + 1
                        ' Example: on the third grid row drawn, RowIndex goes from 2 to 3, and
                        ' ObjForm.Index is set to 3 before k_action is tested. The same value is
                        ' then passed to RestoreCurrentRowFormValues.
                        ObjForm.Index = ew_ConvertToInt(CompanyBranchContactDictionary_list.RowIndex)
                        ' k_action is the action posted for this row. Without it, gridadd rows
                        ' default to insert and all other rows to an empty action.
                        If ObjForm.HasValue("k_action") Then
                            CompanyBranchContactDictionary_list.RowAction = ObjForm.GetValue("k_action")
                        ElseIf CompanyBranchContactDictionary.CurrentAction = "gridadd" Then
                            CompanyBranchContactDictionary_list.RowAction = "insert"
                        Else
                            ' An empty RowAction still lets the row be drawn. Only delete,
                            ' insertdelete, and empty inserts on an F post are left out further
                            ' down.
                            CompanyBranchContactDictionary_list.RowAction = ""
                        End If
                    End If
                    ' KeyCount ends equal to the last RowIndex reached. It is written to the
                    ' key_count hidden field, which the next post reads back as StopRec. Example:
                    ' five grid rows drawn give key_count 5.
                    CompanyBranchContactDictionary_list.KeyCount = ew_ConvertToInt(CompanyBranchContactDictionary_list.RowIndex)
                    ' Attributes and the CSS class are cleared for every row, so handlers, ids and
                    ' classes set for the previous row do not carry into this one.
                    CompanyBranchContactDictionary.ResetAttrs()
                    CompanyBranchContactDictionary.CssClass = ""
                    If CompanyBranchContactDictionary.CurrentAction = "gridadd" Then
                        CompanyBranchContactDictionary_list.LoadDefaultValues()
                    Else
                        ' LoadRowValues takes the reader at the row that the Read in this pass
                        ' moved to. Gridadd rows start from defaults instead, since no reader is
                        ' loaded at the top of the method in that mode.
                        CompanyBranchContactDictionary_list.LoadRowValues(CompanyBranchContactDictionary_list.Recordset)
                    End If
                    ' A view row draws read-only values. An add row draws inputs for a new row, each
                    ' with an o-prefixed hidden old value. An edit row draws inputs for an existing
                    ' row plus its hidden DictionaryID. gridadd makes every row an add row; gridedit makes
                    ' rows whose action is insert add rows and all others edit rows.
                    CompanyBranchContactDictionary.RowType = EW_ROWTYPE_VIEW
                    If CompanyBranchContactDictionary.CurrentAction = "gridadd" Then CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD
                    ' After a cancelled gridadd post, rows show what the user typed. The exception
                    ' is rows posted with k_blankrow, which fall back to the defaults loaded
                    ' above.
                    If CompanyBranchContactDictionary.CurrentAction = "gridadd" AndAlso CompanyBranchContactDictionary.EventCancelled AndAlso Not ObjForm.HasValue("k_blankrow") Then CompanyBranchContactDictionary_list.RestoreCurrentRowFormValues(CompanyBranchContactDictionary_list.RowIndex)
                    If CompanyBranchContactDictionary.CurrentAction = "gridedit" Then
                        ' After a cancelled gridedit post, the posted values replace the stored
                        ' ones, so rejected input is shown again for correction.
                        If CompanyBranchContactDictionary.EventCancelled Then CompanyBranchContactDictionary_list.RestoreCurrentRowFormValues(CompanyBranchContactDictionary_list.RowIndex)
                        If CompanyBranchContactDictionary_list.RowAction = "insert" Then
                            CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD
                        Else
                            ' In gridedit every row not posted as insert becomes an edit row,
                            ' including rows whose k_action is missing entirely.
                            CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT
                        End If
                    End If
                    If CompanyBranchContactDictionary.CurrentAction = "gridedit" Then
                        If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT OrElse CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD Then
                            If CompanyBranchContactDictionary.EventCancelled Then CompanyBranchContactDictionary_list.RestoreCurrentRowFormValues(CompanyBranchContactDictionary_list.RowIndex)
                        End If
                    End If
                    ' EditRowCnt counts only rows drawn for editing an existing record, not new
                    ' rows.
                    If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT Then
                        CompanyBranchContactDictionary_list.EditRowCnt += 1
                    End If
                    ' Only add and edit rows get data-rowindex and an id. View rows, in the Else
                    ' branch, get the mouse and click handlers alone.
                    If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD OrElse CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT Then
                        ' Only the edit action adds this.edit=true to the row script and the
                        ' ewTableEditRow class. Grid add and grid edit rows get the plain
                        ' handlers.
                        If CompanyBranchContactDictionary.CurrentAction = "edit" Then
                            ew_SetAttr(CompanyBranchContactDictionary.RowAttrs, New String(,) {{"onmouseover", "this.edit=true;ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                            CompanyBranchContactDictionary.CssClass = "ewTableEditRow"
                        Else
                            ew_SetAttr(CompanyBranchContactDictionary.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                        End If
                        ' Rows get data-rowindex and an id built from RowIndex only when RowIndex
                        ' is not empty. For example, row 3 becomes
                        ' r3_CompanyBranchContactDictionary.
                        If ew_NotEmpty(CompanyBranchContactDictionary_list.RowIndex) Then
                            CompanyBranchContactDictionary.RowAttrs("data-rowindex") = CompanyBranchContactDictionary_list.RowIndex
                            CompanyBranchContactDictionary.RowAttrs("id") = "r" & CompanyBranchContactDictionary_list.RowIndex & "_CompanyBranchContactDictionary"
                        End If
                    Else
                        ew_SetAttr(CompanyBranchContactDictionary.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                    End If
                    ' RenderRow is called once RowType, the loaded values and the row attributes
                    ' are in place, and RenderListOptions runs after it. The cells written below
                    ' read the field values and attributes left behind by these two calls.
                    CompanyBranchContactDictionary_list.RenderRow()
                    CompanyBranchContactDictionary_list.RenderListOptions()
                    ' Rows posted with the action delete or insertdelete are not drawn again. On
                    ' an F post, a new row left completely empty is dropped as well, so blank rows
                    ' do not come back.
                    If CompanyBranchContactDictionary_list.RowAction <> "delete" AndAlso CompanyBranchContactDictionary_list.RowAction <> "insertdelete" AndAlso Not (CompanyBranchContactDictionary_list.RowAction = "insert" AndAlso CompanyBranchContactDictionary.CurrentAction = "F" AndAlso CompanyBranchContactDictionary_list.EmptyRow()) Then
                        __w.Write(vbCrLf & vbTab & "<tr")
                        ' RowAttributes carries everything set for this row so far: the handlers,
                        ' data-rowindex, the id and any class.
                        __w.Write(CompanyBranchContactDictionary.RowAttributes)
                        __w.Write(">" & vbCrLf)
                        ' The left list option cells come first, matching the left header cells.
                        CompanyBranchContactDictionary_list.ListOptions.Render("body", "left")
                        If CompanyBranchContactDictionary.LanguageID.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(CompanyBranchContactDictionary.LanguageID.CellAttributes)
                            __w.Write(">" & vbCrLf)
                            ' At this point in the loop RowType is VIEW, ADD or EDIT, so for every
                            ' field exactly one of its three blocks writes into the cell. Add
                            ' blocks pair each x-input with an o-field. Edit blocks write the
                            ' x-input alone, and view blocks write display text only.
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD Then
                                ' The select is named with the row number, for example
                                ' x2_LanguageID. EditValue, when it is a list, holds option pairs
                                ' with the value at index 0 and the caption at index 1. The option
                                ' equal to CurrentValue is marked selected.
                                __w.Write(vbCrLf & "<select id=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_LanguageID"" name=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_LanguageID""")
                                __w.Write(CompanyBranchContactDictionary.LanguageID.EditAttributes)
                                __w.Write(">" & vbCrLf)
                                emptywrk = True
                                ' If EditValue is not an ArrayList, the select is written with no
                                ' options at all. emptywrk then stays True, so OldValue is cleared
                                ' just as when no option matches.
                                If ew_IsArrayList(CompanyBranchContactDictionary.LanguageID.EditValue) Then
                                    alwrk = CompanyBranchContactDictionary.LanguageID.EditValue
                                    For optionIndex As Integer = 0 To alwrk.Count - 1
                                        odwrk = alwrk(optionIndex)
                                        ' Each option value is compared with CurrentValue through
                                        ' ew_SameStr, and every option that matches is marked
                                        ' selected. Example: options 1, 2 and 3 with CurrentValue
                                        ' 2 mark only the second.
                                        If ew_SameStr(odwrk(0), CompanyBranchContactDictionary.LanguageID.CurrentValue) Then
                                            selwrk = " selected=""selected"""
                                            emptywrk = False
                                        Else
                                            selwrk = ""
                                        End If
                                        __w.Write(vbCrLf & "<option value=""")
                                        __w.Write(ew_HtmlEncode(odwrk(0)))
                                        __w.Write("""")
                                        __w.Write(selwrk)
                                        __w.Write(">" & vbCrLf)
                                        __w.Write(odwrk(1))
                                        __w.Write(vbCrLf & "</option>" & vbCrLf)
                                    Next
                                End If
                                ' If no option matched CurrentValue, OldValue is cleared, so the
                                ' o-field posts an empty old value rather than one absent from the
                                ' list.
                                If emptywrk Then CompanyBranchContactDictionary.LanguageID.OldValue = ""
                                ' The o-prefixed hidden field posts the value the row started
                                ' with, next to the x-prefixed input that carries the new value.
                                __w.Write(vbCrLf & "</select>" & vbCrLf & "<input type=""hidden"" name=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_LanguageID"" id=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_LanguageID"" value=""")
                                __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.LanguageID.OldValue))
                                __w.Write(""" />" & vbCrLf)
                            End If
                            ' Edit rows get the same option list but no o-field for LanguageID.
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT Then
                                __w.Write(vbCrLf & "<select id=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_LanguageID"" name=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_LanguageID""")
                                __w.Write(CompanyBranchContactDictionary.LanguageID.EditAttributes)
                                __w.Write(">" & vbCrLf)
                                emptywrk = True
                                If ew_IsArrayList(CompanyBranchContactDictionary.LanguageID.EditValue) Then
                                    alwrk = CompanyBranchContactDictionary.LanguageID.EditValue
                                    For optionIndex As Integer = 0 To alwrk.Count - 1
                                        odwrk = alwrk(optionIndex)
                                        If ew_SameStr(odwrk(0), CompanyBranchContactDictionary.LanguageID.CurrentValue) Then
                                            selwrk = " selected=""selected"""
                                            emptywrk = False
                                        Else
                                            selwrk = ""
                                        End If
                                        __w.Write(vbCrLf & "<option value=""")
                                        __w.Write(ew_HtmlEncode(odwrk(0)))
                                        __w.Write("""")
                                        __w.Write(selwrk)
                                        __w.Write(">" & vbCrLf)
                                        __w.Write(odwrk(1))
                                        __w.Write(vbCrLf & "</option>" & vbCrLf)
                                    Next
                                End If
                                If emptywrk Then CompanyBranchContactDictionary.LanguageID.OldValue = ""
                                __w.Write(vbCrLf & "</select>" & vbCrLf)
                            End If
                            ' View rows write no inputs, so nothing from them is posted back when
                            ' the grid form is submitted.
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_VIEW Then
                                __w.Write(vbCrLf & "<div")
                                __w.Write(CompanyBranchContactDictionary.LanguageID.ViewAttributes)
                                __w.Write(">")
                                __w.Write(CompanyBranchContactDictionary.LanguageID.ListViewValue)
                                __w.Write("</div>" & vbCrLf)
                            End If
                            __w.Write(vbCrLf & "<a name=""")
                            ' The anchor uses RowCnt, the position on the page, not RowIndex. For
                            ' example, the third row drawn gets PageObjName followed by _row_3.
                            __w.Write(CompanyBranchContactDictionary_list.PageObjName & "_row_" & CompanyBranchContactDictionary_list.RowCnt)
                            __w.Write(""" id=""")
                            __w.Write(CompanyBranchContactDictionary_list.PageObjName & "_row_" & CompanyBranchContactDictionary_list.RowCnt)
                            __w.Write("""></a>" & vbCrLf)
                            ' New rows carry only the old DictionaryID in an o-field.
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD Then
                                __w.Write(vbCrLf & "<input type=""hidden"" name=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_DictionaryID"" id=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_DictionaryID"" value=""")
                                __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.DictionaryID.OldValue))
                                __w.Write(""" />" & vbCrLf)
                            End If
                            ' Edit rows post the current DictionaryID in an x-field, which ties
                            ' the posted row to its stored record.
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT Then
                                __w.Write(vbCrLf & "<input type=""hidden"" name=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_DictionaryID"" id=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_DictionaryID"" value=""")
                                __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.DictionaryID.CurrentValue))
                                __w.Write(""" />" & vbCrLf)
                            End If
                            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If CompanyBranchContactDictionary.Title.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(CompanyBranchContactDictionary.Title.CellAttributes)
                            __w.Write(">" & vbCrLf)
                            ' The Title input is named x, then the row number, then _Title. This
                            ' is the name the client script checks as a required field.
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD Then
                                __w.Write(vbCrLf & "<input type=""text"" name=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Title"" id=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Title"" size=""30"" value=""")
                                __w.Write(CompanyBranchContactDictionary.Title.EditValue)
                                __w.Write("""")
                                __w.Write(CompanyBranchContactDictionary.Title.EditAttributes)
                                __w.Write(" />" & vbCrLf & "<input type=""hidden"" name=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Title"" id=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Title"" value=""")
                                __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.Title.OldValue))
                                __w.Write(""" />" & vbCrLf)
                            End If
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT Then
                                __w.Write(vbCrLf & "<input type=""text"" name=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Title"" id=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Title"" size=""30"" value=""")
                                __w.Write(CompanyBranchContactDictionary.Title.EditValue)
                                __w.Write("""")
                                __w.Write(CompanyBranchContactDictionary.Title.EditAttributes)
                                __w.Write(" />" & vbCrLf)
                            End If
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_VIEW Then
                                __w.Write(vbCrLf & "<div")
                                __w.Write(CompanyBranchContactDictionary.Title.ViewAttributes)
                                __w.Write(">")
                                __w.Write(CompanyBranchContactDictionary.Title.ListViewValue)
                                __w.Write("</div>" & vbCrLf)
                            End If
                            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If CompanyBranchContactDictionary.Details.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(CompanyBranchContactDictionary.Details.CellAttributes)
                            __w.Write(">" & vbCrLf)
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD Then
                                __w.Write(vbCrLf & "<textarea name=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Details"" id=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Details"" cols=""35"" rows=""4""")
                                __w.Write(CompanyBranchContactDictionary.Details.EditAttributes)
                                __w.Write(">")
                                __w.Write(CompanyBranchContactDictionary.Details.EditValue)
                                __w.Write("</textarea>" & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf)
                                ' Read-only details get ew_ReadOnlyTextArea. Otherwise a CKEditor
                                ' is queued on ew_DHTMLEditors, and its callback replaces the
                                ' textarea by id.
                                If CompanyBranchContactDictionary.Details.[ReadOnly] Then
                                    __w.Write(vbCrLf & "new ew_ReadOnlyTextArea('x")
                                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                    __w.Write("_Details', 35*_width_multiplier, 4*_height_multiplier);" & vbCrLf)
                                Else
                                    __w.Write("ew_DHTMLEditors.push(new ew_DHTMLEditor(""x")
                                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                    __w.Write("_Details"", function() {" & vbCrLf & vbTab & "var oCKeditor = CKEDITOR.replace('x")
                                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                    ' With autoUpdateElement false, CKEditor does not write its
                                    ' content into the textarea when the form submits, so the
                                    ' edited text has to be copied back before posting. The size
                                    ' is 35 by 4, scaled by _width_multiplier and
                                    ' _height_multiplier, matching the textarea's cols and rows.
                                    __w.Write("_Details', { width: 35*_width_multiplier, height: 4*_height_multiplier, autoUpdateElement: false, baseHref: 'ckeditor/'});" & vbCrLf & vbTab & "this.active = true;" & vbCrLf & "}));" & vbCrLf)
                                End If
                                __w.Write(vbCrLf & "-->" & vbCrLf & "</script>" & vbCrLf & "<input type=""hidden"" name=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Details"" id=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Details"" value=""")
                                __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.Details.OldValue))
                                __w.Write(""" />" & vbCrLf)
                            End If
                            ' Edit rows get the same textarea and editor setup as add rows, but no
                            ' o_Details field.
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT Then
                                __w.Write(vbCrLf & "<textarea name=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Details"" id=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Details"" cols=""35"" rows=""4""")
                                __w.Write(CompanyBranchContactDictionary.Details.EditAttributes)
                                __w.Write(">")
                                __w.Write(CompanyBranchContactDictionary.Details.EditValue)
                                __w.Write("</textarea>" & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf)
                                If CompanyBranchContactDictionary.Details.[ReadOnly] Then
                                    __w.Write(vbCrLf & "new ew_ReadOnlyTextArea('x")
                                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                    __w.Write("_Details', 35*_width_multiplier, 4*_height_multiplier);" & vbCrLf)
                                Else
                                    __w.Write("ew_DHTMLEditors.push(new ew_DHTMLEditor(""x")
                                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                    __w.Write("_Details"", function() {" & vbCrLf & vbTab & "var oCKeditor = CKEDITOR.replace('x")
                                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                    __w.Write("_Details', { width: 35*_width_multiplier, height: 4*_height_multiplier, autoUpdateElement: false, baseHref: 'ckeditor/'});" & vbCrLf & vbTab & "this.active = true;" & vbCrLf & "}));" & vbCrLf)
                                End If
                                __w.Write(vbCrLf & "-->" & vbCrLf & "</script>" & vbCrLf)
                            End If
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_VIEW Then
                                __w.Write(vbCrLf & "<div")
                                __w.Write(CompanyBranchContactDictionary.Details.ViewAttributes)
                                __w.Write(">")
                                __w.Write(CompanyBranchContactDictionary.Details.ListViewValue)
                                __w.Write("</div>" & vbCrLf)
                            End If
                            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If CompanyBranchContactDictionary.Sort.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(CompanyBranchContactDictionary.Sort.CellAttributes)
                            __w.Write(">" & vbCrLf)
                            ' x{n}_Sort is the input the client script tests with ew_CheckInteger.
                            ' Its size of 6 sets only the display width, not how many characters
                            ' can be typed.
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD Then
                                __w.Write(vbCrLf & "<input type=""text"" name=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Sort"" id=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Sort"" size=""6"" value=""")
                                __w.Write(CompanyBranchContactDictionary.Sort.EditValue)
                                __w.Write("""")
                                __w.Write(CompanyBranchContactDictionary.Sort.EditAttributes)
                                __w.Write(" />" & vbCrLf & "<input type=""hidden"" name=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Sort"" id=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Sort"" value=""")
                                __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.Sort.OldValue))
                                __w.Write(""" />" & vbCrLf)
                            End If
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT Then
                                __w.Write(vbCrLf & "<input type=""text"" name=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Sort"" id=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Sort"" size=""6"" value=""")
                                __w.Write(CompanyBranchContactDictionary.Sort.EditValue)
                                __w.Write("""")
                                __w.Write(CompanyBranchContactDictionary.Sort.EditAttributes)
                                __w.Write(" />" & vbCrLf)
                            End If
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_VIEW Then
                                __w.Write(vbCrLf & "<div")
                                __w.Write(CompanyBranchContactDictionary.Sort.ViewAttributes)
                                __w.Write(">")
                                __w.Write(CompanyBranchContactDictionary.Sort.ListViewValue)
                                __w.Write("</div>" & vbCrLf)
                            End If
                            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If CompanyBranchContactDictionary.Show.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(CompanyBranchContactDictionary.Show.CellAttributes)
                            __w.Write(">" & vbCrLf)
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD Then
                                ' The checkbox posts 1 only when ticked. An unticked box sends no
                                ' x_Show at all, so only the hidden o_Show arrives for that row.
                                If ew_SameStr(CompanyBranchContactDictionary.Show.CurrentValue, "1") Then
                                    selwrk = " checked=""checked"""
                                Else
                                    selwrk = ""
                                End If
                                __w.Write(vbCrLf & "<input type=""checkbox"" name=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Show"" id=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Show"" value=""1""")
                                __w.Write(selwrk)
                                __w.Write(CompanyBranchContactDictionary.Show.EditAttributes)
                                ' o_Show carries the value the new row started with.
                                __w.Write(" />" & vbCrLf & "<input type=""hidden"" name=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Show"" id=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Show"" value=""")
                                __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.Show.OldValue))
                                __w.Write(""" />" & vbCrLf)
                            End If
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT Then
                                ' Edit rows use the same checkbox rule as add rows but post no
                                ' o_Show.
                                If ew_SameStr(CompanyBranchContactDictionary.Show.CurrentValue, "1") Then
                                    selwrk = " checked=""checked"""
                                Else
                                    selwrk = ""
                                End If
                                __w.Write(vbCrLf & "<input type=""checkbox"" name=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Show"" id=""x")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Show"" value=""1""")
                                __w.Write(selwrk)
                                __w.Write(CompanyBranchContactDictionary.Show.EditAttributes)
                                __w.Write(" />" & vbCrLf)
                            End If
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_VIEW Then
                                ' View rows show Show as a disabled checkbox, ticked only when the
                                ' value is exactly "1". Any other value, including an empty one,
                                ' shows it unticked.
                                If Convert.ToString(CompanyBranchContactDictionary.Show.CurrentValue) = "1" Then
                                    ' This checkbox is for display only. It has no name and is
                                    ' disabled, and disabled inputs are not submitted with a form.
                                    __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                                    __w.Write(CompanyBranchContactDictionary.Show.ListViewValue)
                                    __w.Write(""" checked onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
                                Else
                                    __w.Write(vbCrLf & "<input type=""checkbox"" value=""")
                                    __w.Write(CompanyBranchContactDictionary.Show.ListViewValue)
                                    __w.Write(""" onclick=""this.form.reset();"" disabled=""disabled"" />" & vbCrLf)
                                End If
                            End If
                            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If CompanyBranchContactDictionary.UserID_Add.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(CompanyBranchContactDictionary.UserID_Add.CellAttributes)
                            __w.Write(">" & vbCrLf)
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD Then
                                ' Audit columns have no inputs. New rows carry only the hidden old
                                ' value; edit rows show an empty cell.
                                __w.Write(vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_UserID_Add"" id=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_UserID_Add"" value=""")
                                __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.UserID_Add.OldValue))
                                __w.Write(""" />" & vbCrLf)
                            End If
                            ' Edit rows leave audit cells empty, so this grid posts no audit value
                            ' for existing records.
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT Then __w.Write(vbCrLf & "&nbsp;" & vbCrLf)
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_VIEW Then
                                __w.Write(vbCrLf & "<div")
                                __w.Write(CompanyBranchContactDictionary.UserID_Add.ViewAttributes)
                                __w.Write(">")
                                __w.Write(CompanyBranchContactDictionary.UserID_Add.ListViewValue)
                                __w.Write("</div>" & vbCrLf)
                            End If
                            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If CompanyBranchContactDictionary.Date_Add.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(CompanyBranchContactDictionary.Date_Add.CellAttributes)
                            __w.Write(">" & vbCrLf)
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD Then
                                ' Date columns of new rows carry two old values: fo holds OldValue
                                ' passed through ew_FormatDateTime with format 11, and o holds
                                ' OldValue unformatted.
                                __w.Write(vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""fo")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Date_Add"" id=""fo")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Date_Add"" value=""")
                                __w.Write(ew_HtmlEncode(ew_FormatDateTime(CompanyBranchContactDictionary.Date_Add.OldValue, 11)))
                                __w.Write(""" />" & vbCrLf & "<input type=""hidden"" name=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Date_Add"" id=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Date_Add"" value=""")
                                __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.Date_Add.OldValue))
                                __w.Write(""" />" & vbCrLf)
                            End If
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT Then __w.Write(vbCrLf & "&nbsp;" & vbCrLf)
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_VIEW Then
                                __w.Write(vbCrLf & "<div")
                                __w.Write(CompanyBranchContactDictionary.Date_Add.ViewAttributes)
                                __w.Write(">")
                                __w.Write(CompanyBranchContactDictionary.Date_Add.ListViewValue)
                                __w.Write("</div>" & vbCrLf)
                            End If
                            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If CompanyBranchContactDictionary.UserID_Edit.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(CompanyBranchContactDictionary.UserID_Edit.CellAttributes)
                            __w.Write(">" & vbCrLf)
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD Then
                                __w.Write(vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_UserID_Edit"" id=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_UserID_Edit"" value=""")
                                __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.UserID_Edit.OldValue))
                                __w.Write(""" />" & vbCrLf)
                            End If
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT Then __w.Write(vbCrLf & "&nbsp;" & vbCrLf)
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_VIEW Then
                                __w.Write(vbCrLf & "<div")
                                __w.Write(CompanyBranchContactDictionary.UserID_Edit.ViewAttributes)
                                __w.Write(">")
                                __w.Write(CompanyBranchContactDictionary.UserID_Edit.ListViewValue)
                                __w.Write("</div>" & vbCrLf)
                            End If
                            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If CompanyBranchContactDictionary.Date_Edit.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(CompanyBranchContactDictionary.Date_Edit.CellAttributes)
                            __w.Write(">" & vbCrLf)
                            ' New rows get the same fo and o pair for Date_Edit as for Date_Add.
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD Then
                                __w.Write(vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""fo")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Date_Edit"" id=""fo")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Date_Edit"" value=""")
                                __w.Write(ew_HtmlEncode(ew_FormatDateTime(CompanyBranchContactDictionary.Date_Edit.OldValue, 11)))
                                __w.Write(""" />" & vbCrLf & "<input type=""hidden"" name=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Date_Edit"" id=""o")
                                __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                                __w.Write("_Date_Edit"" value=""")
                                __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.Date_Edit.OldValue))
                                __w.Write(""" />" & vbCrLf)
                            End If
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_EDIT Then __w.Write(vbCrLf & "&nbsp;" & vbCrLf)
                            If CompanyBranchContactDictionary.RowType = EW_ROWTYPE_VIEW Then
                                __w.Write(vbCrLf & "<div")
                                __w.Write(CompanyBranchContactDictionary.Date_Edit.ViewAttributes)
                                __w.Write(">")
                                __w.Write(CompanyBranchContactDictionary.Date_Edit.ListViewValue)
                                __w.Write("</div>" & vbCrLf)
                            End If
                            __w.Write(vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        ' The right list option cells close the row, matching the right header
                        ' cells.
                        CompanyBranchContactDictionary_list.ListOptions.Render("body", "right")
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
                    End If
                End If
            End While
            ' In gridadd and gridedit one extra row is drawn after the data rows. Every input name
            ' in it contains the literal token $rowindex$, for example x$rowindex$_Title.
            If CompanyBranchContactDictionary.CurrentAction = "gridadd" OrElse CompanyBranchContactDictionary.CurrentAction = "gridedit" Then
                ' From here on RowIndex holds text, which is why the loop converted it with
                ' ew_ConvertToInt on every use. KeyCount is not updated after this point.
                CompanyBranchContactDictionary_list.RowIndex = "$rowindex$"
                ' Defaults are loaded so the extra row starts from default values, not from the
                ' last data row.
                CompanyBranchContactDictionary_list.LoadDefaultValues()
                ' Clears the attributes left behind by the last data row.
                CompanyBranchContactDictionary.ResetAttrs()
                ew_SetAttr(CompanyBranchContactDictionary.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                CompanyBranchContactDictionary.CssStyle = ""
                ew_SetAttr(CompanyBranchContactDictionary.RowAttrs, New String(,) {{"onmouseover", "this.edit=true;ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                ' RowIndex is $rowindex$, so ew_NotEmpty is true. The row gets data-rowindex
                ' $rowindex$ and the id r$rowindex$_CompanyBranchContactDictionary, and that id is
                ' replaced with r0_CompanyBranchContactDictionary before the tr is written.
                If ew_NotEmpty(CompanyBranchContactDictionary_list.RowIndex) Then
                    CompanyBranchContactDictionary.RowAttrs("data-rowindex") = CompanyBranchContactDictionary_list.RowIndex
                    CompanyBranchContactDictionary.RowAttrs("id") = "r" & CompanyBranchContactDictionary_list.RowIndex & "_CompanyBranchContactDictionary"
                End If
                ' The extra row is drawn as a new row (EW_ROWTYPE_ADD), so each field has its
                ' o-prefixed old value.
                CompanyBranchContactDictionary.RowType = EW_ROWTYPE_ADD
                CompanyBranchContactDictionary_list.RenderRow()
                CompanyBranchContactDictionary_list.RenderListOptions()
                ' These values are set after RenderRow and RenderListOptions, so they are the ones
                ' written into the tr: the id r0_CompanyBranchContactDictionary and the added
                ' ewTemplate class.
                CompanyBranchContactDictionary.RowAttrs("id") = "r0_CompanyBranchContactDictionary"
                ' ew_AppendClass adds ewTemplate to whatever class RenderRow or RenderListOptions
                ' left in place, rather than replacing it.
                CompanyBranchContactDictionary.RowAttrs("class") = ew_AppendClass(CompanyBranchContactDictionary.RowAttrs("class"), "ewTemplate")
                __w.Write(vbCrLf & vbTab & "<tr")
                __w.Write(CompanyBranchContactDictionary.RowAttributes)
                __w.Write(">" & vbCrLf)
                CompanyBranchContactDictionary_list.ListOptions.Render("body", "left")
                ' Template cells are plain td tags without CellAttributes. Every field is written
                ' as an add input with its o-field, since this row is only ever drawn as a new
                ' row.
                If CompanyBranchContactDictionary.LanguageID.Visible Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "<select id=""x")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_LanguageID"" name=""x")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_LanguageID""")
                    __w.Write(CompanyBranchContactDictionary.LanguageID.EditAttributes)
                    __w.Write(">" & vbCrLf)
                    emptywrk = True
                    ' This uses the same option list as the data rows. With defaults loaded, if no
                    ' option matches, the o-field posts an empty value.
                    If ew_IsArrayList(CompanyBranchContactDictionary.LanguageID.EditValue) Then
                        alwrk = CompanyBranchContactDictionary.LanguageID.EditValue
                        For optionIndex As Integer = 0 To alwrk.Count - 1
                            odwrk = alwrk(optionIndex)
                            If ew_SameStr(odwrk(0), CompanyBranchContactDictionary.LanguageID.CurrentValue) Then
                                selwrk = " selected=""selected"""
                                emptywrk = False
                            Else
                                selwrk = ""
                            End If
                            __w.Write(vbCrLf & "<option value=""")
                            __w.Write(ew_HtmlEncode(odwrk(0)))
                            __w.Write("""")
                            __w.Write(selwrk)
                            __w.Write(">" & vbCrLf)
                            __w.Write(odwrk(1))
                            __w.Write(vbCrLf & "</option>" & vbCrLf)
                        Next
                    End If
                    If emptywrk Then CompanyBranchContactDictionary.LanguageID.OldValue = ""
                    __w.Write(vbCrLf & "</select>" & vbCrLf & "<input type=""hidden"" name=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_LanguageID"" id=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_LanguageID"" value=""")
                    __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.LanguageID.OldValue))
                    __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                End If
                If CompanyBranchContactDictionary.Title.Visible Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "<input type=""text"" name=""x")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Title"" id=""x")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Title"" size=""30"" value=""")
                    __w.Write(CompanyBranchContactDictionary.Title.EditValue)
                    __w.Write("""")
                    __w.Write(CompanyBranchContactDictionary.Title.EditAttributes)
                    __w.Write(" />" & vbCrLf & "<input type=""hidden"" name=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Title"" id=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Title"" value=""")
                    __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.Title.OldValue))
                    __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                End If
                ' The editor script is written with the token as well, for example
                ' CKEDITOR.replace('x$rowindex$_Details'). It therefore refers to the template's
                ' own textarea id.
                If CompanyBranchContactDictionary.Details.Visible Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "<textarea name=""x")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Details"" id=""x")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Details"" cols=""35"" rows=""4""")
                    __w.Write(CompanyBranchContactDictionary.Details.EditAttributes)
                    __w.Write(">")
                    __w.Write(CompanyBranchContactDictionary.Details.EditValue)
                    __w.Write("</textarea>" & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf)
                    If CompanyBranchContactDictionary.Details.[ReadOnly] Then
                        __w.Write(vbCrLf & "new ew_ReadOnlyTextArea('x")
                        __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                        __w.Write("_Details', 35*_width_multiplier, 4*_height_multiplier);" & vbCrLf)
                    Else
                        __w.Write("ew_DHTMLEditors.push(new ew_DHTMLEditor(""x")
                        __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                        __w.Write("_Details"", function() {" & vbCrLf & vbTab & "var oCKeditor = CKEDITOR.replace('x")
                        __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                        __w.Write("_Details', { width: 35*_width_multiplier, height: 4*_height_multiplier, autoUpdateElement: false, baseHref: 'ckeditor/'});" & vbCrLf & vbTab & "this.active = true;" & vbCrLf & "}));" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "-->" & vbCrLf & "</script>" & vbCrLf & "<input type=""hidden"" name=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Details"" id=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Details"" value=""")
                    __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.Details.OldValue))
                    __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                End If
                If CompanyBranchContactDictionary.Sort.Visible Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "<input type=""text"" name=""x")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Sort"" id=""x")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Sort"" size=""6"" value=""")
                    __w.Write(CompanyBranchContactDictionary.Sort.EditValue)
                    __w.Write("""")
                    __w.Write(CompanyBranchContactDictionary.Sort.EditAttributes)
                    __w.Write(" />" & vbCrLf & "<input type=""hidden"" name=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Sort"" id=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Sort"" value=""")
                    __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.Sort.OldValue))
                    __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                End If
                If CompanyBranchContactDictionary.Show.Visible Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                    ' The template checkbox is ticked only when the defaults loaded for this row
                    ' make CurrentValue equal to 1.
                    If ew_SameStr(CompanyBranchContactDictionary.Show.CurrentValue, "1") Then
                        selwrk = " checked=""checked"""
                    Else
                        selwrk = ""
                    End If
                    __w.Write(vbCrLf & "<input type=""checkbox"" name=""x")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Show"" id=""x")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Show"" value=""1""")
                    __w.Write(selwrk)
                    __w.Write(CompanyBranchContactDictionary.Show.EditAttributes)
                    __w.Write(" />" & vbCrLf & "<input type=""hidden"" name=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Show"" id=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Show"" value=""")
                    __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.Show.OldValue))
                    __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                End If
                If CompanyBranchContactDictionary.UserID_Add.Visible Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_UserID_Add"" id=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_UserID_Add"" value=""")
                    __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.UserID_Add.OldValue))
                    __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                End If
                ' Unlike add rows in the loop, the template's Date_Add cell carries only the
                ' o-field, with no fo field. The Date_Edit cell below is built the same way.
                If CompanyBranchContactDictionary.Date_Add.Visible Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Date_Add"" id=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Date_Add"" value=""")
                    __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.Date_Add.OldValue))
                    __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                End If
                If CompanyBranchContactDictionary.UserID_Edit.Visible Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_UserID_Edit"" id=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_UserID_Edit"" value=""")
                    __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.UserID_Edit.OldValue))
                    __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                End If
                If CompanyBranchContactDictionary.Date_Edit.Visible Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>" & vbCrLf & "&nbsp;" & vbCrLf & "<input type=""hidden"" name=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Date_Edit"" id=""o")
                    __w.Write(CompanyBranchContactDictionary_list.RowIndex)
                    __w.Write("_Date_Edit"" value=""")
                    __w.Write(ew_HtmlEncode(CompanyBranchContactDictionary.Date_Edit.OldValue))
                    __w.Write(""" />" & vbCrLf & "</td>" & vbCrLf & vbTab)
                End If
                CompanyBranchContactDictionary_list.ListOptions.Render("body", "right")
                __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
            End If
            ' Closes the tbody and table opened under the TotalRecs test. With no records none of
            ' the grid is written, but in grid modes the hidden fields below still are.
            __w.Write(vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf)
        End If
        ' a_list tells the next post to run gridinsert. key_count is KeyCount from the last data
        ' row drawn; the extra $rowindex$ row is not counted.
        If CompanyBranchContactDictionary.CurrentAction = "gridadd" Then
            __w.Write(vbCrLf & "<input type=""hidden"" name=""a_list"" id=""a_list"" value=""gridinsert"" />" & vbCrLf & "<input type=""hidden"" name=""key_count"" id=""key_count"" value=""")
            __w.Write(CompanyBranchContactDictionary_list.KeyCount)
            __w.Write(""" />" & vbCrLf)
            ' MultiSelectKey is written as it stands, right after key_count and inside the same
            ' form.
            __w.Write(CompanyBranchContactDictionary_list.MultiSelectKey)
            __w.Write(vbCrLf)
        End If
        ' In gridedit the post runs gridupdate, with the same key_count rule.
        If CompanyBranchContactDictionary.CurrentAction = "gridedit" Then
            __w.Write(vbCrLf & "<input type=""hidden"" name=""a_list"" id=""a_list"" value=""gridupdate"" />" & vbCrLf & "<input type=""hidden"" name=""key_count"" id=""key_count"" value=""")
            __w.Write(CompanyBranchContactDictionary_list.KeyCount)
            __w.Write(""" />" & vbCrLf)
            __w.Write(CompanyBranchContactDictionary_list.MultiSelectKey)
            __w.Write(vbCrLf)
        End If
        ' Closes a div and a form for which this method writes no opening tag of its own.
        __w.Write(vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf)
        ' The reader is closed once every row is written. The lower pager below uses only the
        ' counts kept on the page object, not the recordset.
        If CompanyBranchContactDictionary_list.Recordset IsNot Nothing Then
            ' Close ends the reader and Dispose then releases it. Both run only when a reader was
            ' loaded, which the gridadd path does not do at the top of this method.
            CompanyBranchContactDictionary_list.Recordset.Close()
            CompanyBranchContactDictionary_list.Recordset.Dispose()
        End If
        ' The lower panel repeats the upper one but needs records. Its pager is the one built
        ' above whenever the upper panel ran.
        If CompanyBranchContactDictionary_list.TotalRecs > 0 AndAlso ew_Empty(CompanyBranchContactDictionary.Export) Then
            __w.Write(vbCrLf & "<div class=""ewGridLowerPanel"">" & vbCrLf)
            If CompanyBranchContactDictionary.CurrentAction <> "gridadd" AndAlso CompanyBranchContactDictionary.CurrentAction <> "gridedit" Then
                __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                ' Both panels need an empty Export and an action other than gridadd or gridedit.
                ' When this runs, the upper panel has already built Pager, so the Nothing test
                ' finds it set and the same page numbers are shown.
                If CompanyBranchContactDictionary_list.Pager Is Nothing Then CompanyBranchContactDictionary_list.Pager = New cPrevNextPager(CompanyBranchContactDictionary_list.StartRec, CompanyBranchContactDictionary_list.DisplayRecs, CompanyBranchContactDictionary_list.TotalRecs)
                If CompanyBranchContactDictionary_list.Pager.RecordCount > 0 Then
                    __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                    __w.Write(Language.Phrase("Page"))
                    __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                    If CompanyBranchContactDictionary_list.Pager.FirstButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(CompanyBranchContactDictionary_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(CompanyBranchContactDictionary_list.Pager.FirstButton.Start)
                        __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerFirst"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerFirst"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                    If CompanyBranchContactDictionary_list.Pager.PrevButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(CompanyBranchContactDictionary_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(CompanyBranchContactDictionary_list.Pager.PrevButton.Start)
                        __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerPrevious"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerPrevious"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                    __w.Write("pageno")
                    __w.Write(""" id=""")
                    __w.Write("pageno")
                    __w.Write(""" value=""")
                    __w.Write(CompanyBranchContactDictionary_list.Pager.CurrentPage)
                    __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                    If CompanyBranchContactDictionary_list.Pager.NextButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(CompanyBranchContactDictionary_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(CompanyBranchContactDictionary_list.Pager.NextButton.Start)
                        __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerNext"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerNext"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                    If CompanyBranchContactDictionary_list.Pager.LastButton.Enabled Then
                        __w.Write(vbCrLf & vbTab & "<td><a href=""")
                        __w.Write(CompanyBranchContactDictionary_list.PageUrl)
                        __w.Write("start=")
                        __w.Write(CompanyBranchContactDictionary_list.Pager.LastButton.Start)
                        __w.Write("""><img src=""aspximages/last.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerLast"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbTab & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/lastdisab.gif"" alt=""")
                        __w.Write(Language.Phrase("PagerLast"))
                        __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                    End If
                    __w.Write(vbCrLf & vbTab & "<td><span class=""aspnetmaker"">&nbsp;")
                    __w.Write(Language.Phrase("Of"))
                    __w.Write("&nbsp;")
                    __w.Write(CompanyBranchContactDictionary_list.Pager.PageCount)
                    __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                    __w.Write(Language.Phrase("Record"))
                    __w.Write("&nbsp;")
                    __w.Write(CompanyBranchContactDictionary_list.Pager.FromIndex)
                    __w.Write("&nbsp;")
                    __w.Write(Language.Phrase("To"))
                    __w.Write("&nbsp;")
                    __w.Write(CompanyBranchContactDictionary_list.Pager.ToIndex)
                    __w.Write("&nbsp;")
                    __w.Write(Language.Phrase("Of"))
                    __w.Write("&nbsp;")
                    __w.Write(CompanyBranchContactDictionary_list.Pager.RecordCount)
                    __w.Write("</span>" & vbCrLf)
                Else
                    ' Getting here needs the pager to report no records while TotalRecs is above
                    ' 0. In that case the same message rules as the upper panel apply.
                    If Security.CanList Then
                        If CompanyBranchContactDictionary_list.SearchWhere = "0=101" Then
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("EnterSearchCriteria"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("NoRecord"))
                            __w.Write("</span>" & vbCrLf & vbTab)
                        End If
                    Else
                        __w.Write(vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("NoPermission"))
                        __w.Write("</span>" & vbCrLf & vbTab)
                    End If
                End If
                __w.Write(vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                ' Entering the lower panel already requires TotalRecs above 0. This test therefore
                ' always passes here, and the records-per-page box is always written.
                If CompanyBranchContactDictionary_list.TotalRecs > 0 Then
                    __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                    __w.Write(Language.Phrase("RecordsPerPage"))
                    __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""CompanyBranchContactDictionary"" />" & vbCrLf & "<select name=""")
                    __w.Write("RecPerPage")
                    __w.Write(""" id=""")
                    __w.Write("RecPerPage")
                    __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                    If CompanyBranchContactDictionary_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                    __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                    If CompanyBranchContactDictionary_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                    __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                    If CompanyBranchContactDictionary_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                    __w.Write(">100</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                End If
                __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
            End If
            __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
            ' The same link rules as the upper panel apply. Add links need CanAdd, grid edit needs
            ' CanEdit and at least one record, and the grid modes show blank-row, insert or save,
            ' and cancel links.
            If CompanyBranchContactDictionary.CurrentAction <> "gridadd" AndAlso CompanyBranchContactDictionary.CurrentAction <> "gridedit" Then
                If Security.CanAdd Then
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(CompanyBranchContactDictionary_list.AddUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("AddLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(CompanyBranchContactDictionary_list.GridAddUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("GridAddLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
                If Security.CanEdit AndAlso CompanyBranchContactDictionary_list.TotalRecs > 0 Then
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(CompanyBranchContactDictionary_list.GridEditUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("GridEditLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
            Else
                If CompanyBranchContactDictionary.CurrentAction = "gridadd" Then
                    If CompanyBranchContactDictionary.AllowAddDeleteRow Then
                        __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""javascript:void(0);"" onclick=""ew_AddGridRow(this);"">")
                        __w.Write(Language.Phrase("AddBlankRow"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href="""" onclick=""return ew_SubmitForm(CompanyBranchContactDictionary_list, ew_GetForm('fCompanyBranchContactDictionarylist'));"">")
                    __w.Write(Language.Phrase("GridInsertLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(CompanyBranchContactDictionary_list.PageUrl)
                    __w.Write("a=cancel"">")
                    __w.Write(Language.Phrase("GridCancelLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
                If CompanyBranchContactDictionary.CurrentAction = "gridedit" Then
                    If CompanyBranchContactDictionary.AllowAddDeleteRow AndAlso Security.CanAdd Then
                        __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""javascript:void(0);"" onclick=""ew_AddGridRow(this);"">")
                        __w.Write(Language.Phrase("AddBlankRow"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href="""" onclick=""return ew_SubmitForm(CompanyBranchContactDictionary_list, ew_GetForm('fCompanyBranchContactDictionarylist'));"">")
                    __w.Write(Language.Phrase("GridSaveLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(CompanyBranchContactDictionary_list.PageUrl)
                    __w.Write("a=cancel"">")
                    __w.Write(Language.Phrase("GridCancelLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                End If
            End If
            __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
        End If
        ' Closes the outer grid table opened before the upper panel.
        __w.Write(vbCrLf & "</td></tr></table>" & vbCrLf)
        ' The page footer comes after the grid table and before the closing script block.
        CompanyBranchContactDictionary_list.ShowPageFooter()
        ' The closing script block is left out of exports.
        If ew_Empty(CompanyBranchContactDictionary.Export) Then Me.WriteUTF8ResourceString(__w, 14140, 270, True)
    End Sub

    ''' <summary>
    ''' Sets page-level properties and registers the content template. FrameworkInitialize calls it,
    ''' which is early enough for MasterPageFile, because ASP.NET accepts that property only up to
    ''' PreInit.
    ''' </summary>
    <DebuggerNonUserCode()>
    Private Sub __BuildControlTree(ByVal __ctrl As CompanyBranchContactDictionarylist)
        ' Code page 65001 is UTF-8, the same encoding as the resource slices written by
        ' WriteUTF8ResourceString.
        __ctrl.CodePage = 65001
        ' A relative name, resolved against the ~/Admin path set in the constructor.
        __ctrl.MasterPageFile = "masterpage.master"
        ' InitializeCulture is the Page hook for culture settings. It runs here, before the
        ' content template is registered.
        Me.InitializeCulture()
        ' This page's content goes into the master page's Content placeholder.
        Me.AddContentTemplate("Content", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf Me.__BuildControlContent)))
        Dim parser As IParserAccessor = __ctrl
        ' The page's own only child is a line break. Everything visible comes from the Content
        ' template.
        parser.AddParsedSubObject(New LiteralControl(vbCrLf))
    End Sub

    ''' <summary>
    ''' Runs before the page's Init stage. The base call comes first, and the tree is built on this
    ''' instance. The dependencies are added last, from the shared field the constructor filled.
    ''' </summary>
    <DebuggerNonUserCode()>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        ' The resource pointer is set before the tree is built. WriteUTF8ResourceString reads from
        ' it by offset and length when the page renders.
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    ''' <summary>
    ''' Returns the same fixed value for every instance of this page class.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 1172548862
    End Function

    ''' <summary>
    ''' Adds nothing of its own. The base Page.ProcessRequest runs the whole request, including
    ''' FrameworkInitialize and the render that reaches __RenderContent.
    ''' </summary>
    <DebuggerNonUserCode()>
    Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
