Imports AspNetMaker9_Travel_System_Centralized

Namespace ASP
    ''' <summary>
    ''' Shared page class for the Companylist list screen; it wires the page's content template to
    ''' __RenderContent, which writes the whole company grid, search panel and pagers straight to
    ''' the output writer.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class Companylist
        Inherits Global.Companylist

        ''' <summary>
        ''' Set to True after the first constructor run, so the string resource and the dependency
        ''' list are built once and then shared by every later instance of the page.
        ''' </summary>
        Private Shared __initialized As Boolean

        ''' <summary>
        ''' Holds the result of ReadStringResource, shared by all instances; FrameworkInitialize
        ''' points the page at it so that the WriteUTF8ResourceString calls can copy fixed text by
        ''' offset and length.
        ''' </summary>
        Private Shared __stringResource As Object

        ''' <summary>
        ''' Wrapped form of the six dependency paths built in the constructor; FrameworkInitialize
        ''' attaches it to every instance through AddWrappedFileDependencies.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            ' The virtual path is set on each new instance, before the one-time setup below,
            ' because it is per-page-object state rather than shared state.
            Me.AppRelativeVirtualPath = "~/Admin/Companylist.aspx"
            ' Only the first instance pays for reading the string resource and wrapping the
            ' dependency list; every later instance reuses the shared fields as they stand.
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' New String(5) creates six slots, indexes 0 to 5: the page, the menu control, the
                ' master page, their code files, and this page's own code file.
                Dim dependencies() As String = New String(5) {}
                dependencies(0) = "~/Admin/Companylist.aspx"
                dependencies(1) = "~/Admin/ewmenu.ascx"
                dependencies(2) = "~/Admin/ewmenu.ascx.vb"
                dependencies(3) = "~/Admin/masterpage.master"
                dependencies(4) = "~/Admin/masterpage.master.vb"
                dependencies(5) = "~/Admin/Companylist.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Runs on every construction, not just the first, so each request for this page gets
            ' the same very long ScriptTimeout, measured in seconds.
            Me.Server.ScriptTimeout = 30000000
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
            ' The content placeholder renders by calling __RenderContent with its own writer,
            ' instead of rendering child controls, so all markup for the content area comes from
            ' that method.
            __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf Me.__RenderContent))
        End Sub

        ''' <summary>
        ''' Writes the page body in a fixed order: optional script and search panel, page header and
        ''' message, upper pager, the grid form, then the lower pager and trailing script. Company
        ''' holds the field and export state and Company_list holds the paging counters and
        ''' recordset, and both are read throughout.
        ''' </summary>
        Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
            __w.Write(vbCrLf)
            ' Company.Export is empty on a normal screen view, so this script block and the other
            ' interactive parts guarded the same way are left out of exported output.
            If ew_Empty(Company.Export) Then
                ' The three fixed resource ranges used here and in the search panel are
                ' contiguous: 0+984 ends at 984, 984+418 ends at 1402, and 1402+258 ends at 1660,
                ' which is where the trailing range starts.
                Me.WriteUTF8ResourceString(__w, 0, 984, True)
                __w.Write(vbCrLf & "Company_list.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
                Me.WriteUTF8ResourceString(__w, 984, 418, True)
            End If
            ' The open recordset is kept on Company_list because the row loop reads from it much
            ' later in this method; it is closed and disposed only after the grid form has been
            ' written.
            Company_list.Recordset = Company_list.LoadRecordset()
            Company_list.StartRec = 1
            ' A non-positive page size is replaced by the total, which shows every record on one
            ' page; for example, DisplayRecs 0 with TotalRecs 55 becomes 55.
            If Company_list.DisplayRecs <= 0 Then Company_list.DisplayRecs = Company_list.TotalRecs
            ' SetUpStartRec is skipped only when ExportAll is set and an export is running, so
            ' StartRec stays at 1. This matches the row loop, which exports every record in that
            ' case.
            If Not Company.ExportAll OrElse ew_Empty(Company.Export) Then Company_list.SetUpStartRec()
            __w.Write(vbCrLf & "<p class=""aspnetmaker ewTitle"" style=""white-space: nowrap;"">")
            __w.Write(Language.Phrase("TblTypeTABLE"))
            __w.Write(Company.TableCaption)
            __w.Write(vbCrLf & "&nbsp;&nbsp;")
            ' Export options are rendered between the table caption and the closing paragraph tag,
            ' so they appear on the title line.
            Company_list.ExportOptions.Render("body")
            __w.Write(vbCrLf & "</p>" & vbCrLf)
            ' The search panel needs search permission and appears only on a plain view, with no
            ' export and no pending CurrentAction such as grid add or grid edit.
            If Security.CanSearch Then
                If Company.Export = "" AndAlso Company.CurrentAction = "" Then
                    __w.Write(vbCrLf & "<a href=""javascript:ew_ToggleSearchPanel(Company_list);"" style=""text-decoration: none;""><img id=""Company_list_SearchImage"" src=""aspximages/collapse.gif"" alt="""" width=""9"" height=""9"" border=""0""></a><span class=""aspnetmaker"">&nbsp;")
                    __w.Write(Language.Phrase("Search"))
                    Me.WriteUTF8ResourceString(__w, 1402, 258, True)
                    ' Stored advanced search values are loaded only when no search error is
                    ' recorded in gsSearchError.
                    If gsSearchError = "" Then Company_list.LoadAdvancedSearch()
                    ' The row is rendered in search mode before the two dropdowns are written,
                    ' because the option loops below read the fields' EditValue and AdvancedSearch
                    ' values for this search row.
                    Company.RowType = EW_ROWTYPE_SEARCH
                    Company.ResetAttrs()
                    Company_list.RenderRow()
                    __w.Write(vbCrLf & "<div id=""xsr_1"" class=""ewCssTableRow"">" & vbCrLf & vbTab & "<span id=""xsc_CountryID"" class=""ewCssTableCell"">" & vbCrLf & vbTab & vbTab & "<span class=""ewSearchCaption"">")
                    __w.Write(Company.CountryID.FldCaption)
                    __w.Write("</span>" & vbCrLf & vbTab & vbTab & "<span class=""ewSearchOprCell"">")
                    __w.Write(Language.Phrase("="))
                    __w.Write("<input type=""hidden"" name=""z_CountryID"" id=""z_CountryID"" value=""="" /></span>" & vbCrLf & vbTab & vbTab & "<span class=""ewSearchField"">" & vbCrLf)
                    ' The onchange handler must be stored before EditAttributes is written to the
                    ' select tag, or the select would not refresh the city list when the country
                    ' changes.
                    Company.CountryID.EditAttrs("onchange") = "ew_UpdateOpt('x_CityID','x_CountryID',true);"
                    __w.Write(vbCrLf & "<select id=""x_CountryID"" name=""x_CountryID""")
                    __w.Write(Company.CountryID.EditAttributes)
                    __w.Write(">" & vbCrLf)
                    emptywrk = True
                    ' EditValue is used as a list of rows in which index 0 is the option value and
                    ' index 1 is the display text. When it is not a list, the select is written
                    ' with no options.
                    If ew_IsArrayList(Company.CountryID.EditValue) Then
                        alwrk = Company.CountryID.EditValue
                        For i As Integer = 0 To alwrk.Count - 1
                            odwrk = alwrk(i)
                            ' An option is marked selected when its value matches the stored
                            ' search value under ew_SameStr. For example, with search value 7,
                            ' only the row whose first item is 7 gets selected="selected".
                            If ew_SameStr(odwrk(0), Company.CountryID.AdvancedSearch.SearchValue) Then
                                selwrk = " selected=""selected"""
                                emptywrk = False
                            Else
                                selwrk = ""
                            End If
                            __w.Write(vbCrLf & "<option value=""")
                            ' Only the option value is HTML-encoded here; the display text at
                            ' index 1 is written as it stands.
                            __w.Write(ew_HtmlEncode(odwrk(0)))
                            __w.Write("""")
                            __w.Write(selwrk)
                            __w.Write(">" & vbCrLf)
                            __w.Write(odwrk(1))
                            __w.Write(vbCrLf & "</option>" & vbCrLf)
                        Next
                    End If
                    __w.Write(vbCrLf & "</select>" & vbCrLf)
                    ' Builds the country lookup query. The three empty Disp columns give it the
                    ' same five-column shape as the city query further down.
                    sSqlWrk = "SELECT dbo.Country.CountryID, dbo.Country.Name_Unused, '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld] FROM dbo.Country INNER JOIN dbo.Agents ON dbo.Agents.CountryID = dbo.Country.CountryID"
                    sWhereWrk = ""
                    ' sWhereWrk was just set to an empty string, so no WHERE clause is added and
                    ' only the ORDER BY is appended.
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    sSqlWrk &= " ORDER BY dbo.Country.IsActiveWebsite DESC, dbo.Country.Name_Unused"
                    ' The finished query text goes through cTEA.Encrypt, and only that result is
                    ' placed in the hidden s_x_CountryID field, so the plain SQL is never written
                    ' into the page.
                    sSqlWrk = cTEA.Encrypt(sSqlWrk, "YOUR_ENCRYPTION_KEY")
                    __w.Write(vbCrLf & "<input type=""hidden"" name=""s_x_CountryID"" id=""s_x_CountryID"" value=""")
                    __w.Write(sSqlWrk)
                    ' The hidden lft_x_CountryID field is written empty, while the matching field
                    ' for the city select is written with the value 1.
                    __w.Write(""">" & vbCrLf & "<input type=""hidden"" name=""lft_x_CountryID"" id=""lft_x_CountryID"" value="""">" & vbCrLf & "</span>" & vbCrLf & vbTab & vbTab & "</span>" & vbCrLf & "</div>" & vbCrLf & "<div id=""xsr_2"" class=""ewCssTableRow"">" & vbCrLf & vbTab & "<span id=""xsc_CityID"" class=""ewCssTableCell"">" & vbCrLf & vbTab & vbTab & "<span class=""ewSearchCaption"">")
                    __w.Write(Company.CityID.FldCaption)
                    __w.Write("</span>" & vbCrLf & vbTab & vbTab & "<span class=""ewSearchOprCell"">")
                    __w.Write(Language.Phrase("="))
                    __w.Write("<input type=""hidden"" name=""z_CityID"" id=""z_CityID"" value=""="" /></span>" & vbCrLf & vbTab & vbTab & "<span class=""ewSearchField"">" & vbCrLf & "<select id=""x_CityID"" name=""x_CityID""")
                    __w.Write(Company.CityID.EditAttributes)
                    __w.Write(">" & vbCrLf)
                    emptywrk = True
                    If ew_IsArrayList(Company.CityID.EditValue) Then
                        alwrk = Company.CityID.EditValue
                        For j As Integer = 0 To alwrk.Count - 1
                            odwrk = alwrk(j)
                            ' Same selection rule as the country loop, but matched against the
                            ' city field's stored search value.
                            If ew_SameStr(odwrk(0), Company.CityID.AdvancedSearch.SearchValue) Then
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
                    __w.Write(vbCrLf & "</select>" & vbCrLf)
                    sSqlWrk = "SELECT [CityID], [Name_Unused], '' AS [Disp2Fld], '' AS [Disp3Fld], '' AS [Disp4Fld] FROM [dbo].[City]"
                    ' Unlike the country query, this one keeps a WHERE clause on CountryID. The
                    ' clause contains the literal token {filter_value} inside the IN list before
                    ' the query is encrypted.
                    sWhereWrk = "[CountryID] IN ({filter_value})"
                    If sWhereWrk <> "" Then sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    sSqlWrk &= " ORDER BY [Name_Unused] Asc"
                    sSqlWrk = cTEA.Encrypt(sSqlWrk, "YOUR_ENCRYPTION_KEY")
                    __w.Write(vbCrLf & "<input type=""hidden"" name=""s_x_CityID"" id=""s_x_CityID"" value=""")
                    __w.Write(sSqlWrk)
                    ' Opens the third search row, which holds the submit button, the reset link
                    ' and, when there is a search, the highlight toggle.
                    __w.Write(""">" & vbCrLf & "<input type=""hidden"" name=""lft_x_CityID"" id=""lft_x_CityID"" value=""1"">" & vbCrLf & "</span>" & vbCrLf & vbTab & vbTab & "</span>" & vbCrLf & "</div>" & vbCrLf & "<div id=""xsr_3"" class=""ewCssTableRow"">" & vbCrLf & vbTab & vbTab & vbTab & "<input type=""Submit"" name=""Submit"" id=""Submit"" value=""")
                    __w.Write(ew_BtnCaption(Language.Phrase("QuickSearchBtn")))
                    __w.Write(""" />&nbsp;" & vbCrLf & vbTab & vbTab & vbTab & "<a href=""")
                    __w.Write(Company_list.PageUrl)
                    ' PageUrl is followed directly by cmd=reset, so PageUrl must already end with
                    ' a query separator for the link to form a valid query string; the pager links
                    ' below rely on the same thing for start=.
                    __w.Write("cmd=reset"">")
                    __w.Write(Language.Phrase("ShowAll"))
                    __w.Write("</a>&nbsp;" & vbCrLf & vbTab & vbTab & vbTab)
                    ' The hide-highlight link is offered only when a search filter is active and
                    ' it matched at least one record.
                    If Company_list.SearchWhere <> "" AndAlso Company_list.TotalRecs > 0 Then
                        __w.Write(vbCrLf & vbTab & vbTab & vbTab & "<a href=""javascript:void(0);"" onclick=""ew_ToggleHighlight(Company_list, this, '")
                        __w.Write(Company.HighlightName)
                        __w.Write("');"">")
                        __w.Write(Language.Phrase("HideHighlight"))
                        __w.Write("</a>" & vbCrLf & vbTab & vbTab & vbTab)
                    End If
                    ' Closes the last search row, the search panel, and the search form.
                    __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf & "</div>" & vbCrLf)
                End If
            End If
            Company_list.ShowPageHeader()
            Company_list.ShowMessage()
            ' Outer grid table; it stays open across the upper panel, the list form and the lower
            ' panel, and is closed just before the trailing script.
            __w.Write(vbCrLf & "<br />" & vbCrLf & "<table cellspacing=""0"" class=""ewGrid""><tr><td class=""ewGridContent"">" & vbCrLf)
            ' The upper panel does not check TotalRecs, so on a normal view the pager area and the
            ' add links appear even when nothing matched. The lower panel is written only when
            ' records exist.
            If ew_Empty(Company.Export) Then
                __w.Write(vbCrLf & "<div class=""ewGridUpperPanel"">" & vbCrLf)
                ' Paging controls are hidden while rows are being added or edited in the grid.
                If Company.CurrentAction <> "gridadd" AndAlso Company.CurrentAction <> "gridedit" Then
                    __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                    ' The pager is created only once per request from StartRec, DisplayRecs and
                    ' TotalRecs. The lower panel checks for Nothing again and reuses this same
                    ' instance, so both pagers show identical positions.
                    If Company_list.Pager Is Nothing Then Company_list.Pager = New cPrevNextPager(Company_list.StartRec, Company_list.DisplayRecs, Company_list.TotalRecs)
                    ' With no records, the message depends on permission and the search filter: no
                    ' list permission gives NoPermission, the exact filter "0=101" gives
                    ' EnterSearchCriteria, and anything else gives NoRecord.
                    If Company_list.Pager.RecordCount > 0 Then
                        __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Page"))
                        __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                        ' Each of the four navigation buttons follows the same pattern: when
                        ' enabled, a link to PageUrl with start set to that button's Start value;
                        ' when disabled, the greyed image with no link.
                        If Company_list.Pager.FirstButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(Company_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(Company_list.Pager.FirstButton.Start)
                            __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerFirst"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                        If Company_list.Pager.PrevButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(Company_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(Company_list.Pager.PrevButton.Start)
                            __w.Write("""><img src=""aspximages/prev.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/prevdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerPrevious"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        ' The current page is written into an editable pageno text box inside the
                        ' ewpagerform form, so a page number can be typed in and submitted.
                        __w.Write(vbCrLf & "<!--current page number-->" & vbCrLf & vbTab & "<td><input type=""text"" name=""")
                        __w.Write("pageno")
                        __w.Write(""" id=""")
                        __w.Write("pageno")
                        __w.Write(""" value=""")
                        __w.Write(Company_list.Pager.CurrentPage)
                        __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                        If Company_list.Pager.NextButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(Company_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(Company_list.Pager.NextButton.Start)
                            __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                        Else
                            __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                            __w.Write(Language.Phrase("PagerNext"))
                            __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                        End If
                        __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                        If Company_list.Pager.LastButton.Enabled Then
                            __w.Write(vbCrLf & vbTab & "<td><a href=""")
                            __w.Write(Company_list.PageUrl)
                            __w.Write("start=")
                            __w.Write(Company_list.Pager.LastButton.Start)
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
                        __w.Write(Company_list.Pager.PageCount)
                        __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                        __w.Write(Language.Phrase("Record"))
                        __w.Write("&nbsp;")
                        ' Shows the record range of the current page, for example "Record 21 To 40
                        ' Of 55" when the second 20-record page of 55 records is shown.
                        __w.Write(Company_list.Pager.FromIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("To"))
                        __w.Write("&nbsp;")
                        __w.Write(Company_list.Pager.ToIndex)
                        __w.Write("&nbsp;")
                        __w.Write(Language.Phrase("Of"))
                        __w.Write("&nbsp;")
                        __w.Write(Company_list.Pager.RecordCount)
                        __w.Write("</span>" & vbCrLf)
                    Else
                        If Security.CanList Then
                            If Company_list.SearchWhere = "0=101" Then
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
                    ' The page-size select is written only when records exist, and changing it
                    ' submits the pager form together with the hidden table name t=Company.
                    If Company_list.TotalRecs > 0 Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                        __w.Write(Language.Phrase("RecordsPerPage"))
                        __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""Company"" />" & vbCrLf & "<select name=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" id=""")
                        __w.Write("RecPerPage")
                        __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                        ' Each numeric option is selected only on an exact match with DisplayRecs.
                        ' A size such as 55, which comes from the all-records rule above, selects
                        ' none of them, and ALL is selected only when RecordsPerPage is -1.
                        If Company_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                        __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                        If Company_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                        __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                        If Company_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                        __w.Write(">100</option>" & vbCrLf & "<option value=""1000""")
                        If Company_list.DisplayRecs = 1000 Then __w.Write(" selected=""selected""")
                        __w.Write(">1000</option>" & vbCrLf & "<option value=""ALL""")
                        If Company.RecordsPerPage = -1 Then __w.Write(" selected=""selected""")
                        __w.Write(">")
                        __w.Write(Language.Phrase("AllRecords"))
                        __w.Write("</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                End If
                __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                ' The plain add link needs add permission. The combined master and detail add link
                ' also needs CompanyDictionary.DetailAdd and add permission on the
                ' CompanyDictionary table.
                If Security.CanAdd Then
                    __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                    __w.Write(Company_list.AddUrl)
                    __w.Write(""">")
                    __w.Write(Language.Phrase("AddLink"))
                    __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                    If CompanyDictionary.DetailAdd AndAlso Security.AllowAdd("CompanyDictionary") Then
                        __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                        ' The detail add link reuses Company.AddUrl and appends
                        ' showdetail=CompanyDictionary, so the add page opens with the detail
                        ' section shown.
                        __w.Write(Company.AddUrl & "?showdetail=CompanyDictionary")
                        __w.Write(""">")
                        __w.Write(Language.Phrase("AddLink"))
                        __w.Write("&nbsp;")
                        __w.Write(Company.TableCaption)
                        __w.Write("/")
                        __w.Write(CompanyDictionary.TableCaption)
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                    End If
                End If
                __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
            End If
            ' The list form posts back to the same page and carries its own hidden t=Company. The
            ' grid table goes inside it only when records exist; otherwise the form holds just the
            ' empty middle panel.
            __w.Write(vbCrLf & "<form name=""fCompanylist"" id=""fCompanylist"" class=""ewForm"" method=""post"">" & vbCrLf & "<input type=""hidden"" name=""t"" id=""t"" value=""Company"" />" & vbCrLf & "<div id=""gmp_Company"" class=""ewGridMiddlePanel"">" & vbCrLf)
            If Company_list.TotalRecs > 0 Then
                __w.Write(vbCrLf & "<table cellspacing=""0"" data-rowhighlightclass=""ewTableHighlightRow"" data-rowselectclass=""ewTableSelectRow"" data-roweditclass=""ewTableEditRow"" class=""ewTable ewTableSeparate"">" & vbCrLf)
                __w.Write(Company.TableCustomInnerHtml)
                __w.Write(vbCrLf & "<thead><!-- Table header -->" & vbCrLf & vbTab & "<tr class=""ewTableHeader"">" & vbCrLf)
                ' List options are rendered before the header so that the left and right option
                ' columns line up with the field columns on both sides.
                Company_list.RenderListOptions()
                Company_list.ListOptions.Render("header", "left")
                ' Header cells and body cells are written in the same field order and guarded by
                ' the same Visible flags. Any change to one list must be mirrored in the other, or
                ' the columns will shift.
                If Company.Name_Unused.Visible Then
                    ' An empty SortUrl gives a plain caption. Otherwise the caption becomes a
                    ' clickable ew_Sort target, and an up or down arrow is shown only when Sort is
                    ' exactly "ASC" or "DESC".
                    If Company.SortUrl(Company.Name_Unused) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Company.Name_Unused.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Company.SortUrl(Company.Name_Unused))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Company.Name_Unused.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Company.Name_Unused.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Company.Name_Unused.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                If Company.CompanyCode.Visible Then
                    If Company.SortUrl(Company.CompanyCode) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Company.CompanyCode.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Company.SortUrl(Company.CompanyCode))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Company.CompanyCode.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Company.CompanyCode.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Company.CompanyCode.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                If Company.CountryID.Visible Then
                    If Company.SortUrl(Company.CountryID) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Company.CountryID.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Company.SortUrl(Company.CountryID))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Company.CountryID.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Company.CountryID.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Company.CountryID.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                If Company.CityID.Visible Then
                    If Company.SortUrl(Company.CityID) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Company.CityID.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Company.SortUrl(Company.CityID))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Company.CityID.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Company.CityID.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Company.CityID.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                If Company.HotLine.Visible Then
                    If Company.SortUrl(Company.HotLine) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Company.HotLine.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Company.SortUrl(Company.HotLine))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Company.HotLine.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Company.HotLine.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Company.HotLine.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                If Company.Phone.Visible Then
                    If Company.SortUrl(Company.Phone) = "" Then
                        __w.Write(vbCrLf & vbTab & vbTab & "<td>")
                        __w.Write(Company.Phone.FldCaption)
                        __w.Write("</td>" & vbCrLf & vbTab)
                    Else
                        __w.Write(vbCrLf & vbTab & vbTab & "<td><div class=""ewPointer"" onmousedown=""ew_Sort(event,'")
                        __w.Write(Company.SortUrl(Company.Phone))
                        __w.Write("',1);"">" & vbCrLf & vbTab & vbTab & vbTab & "<table cellspacing=""0"" class=""ewTableHeaderBtn""><thead><tr><td>")
                        __w.Write(Company.Phone.FldCaption)
                        __w.Write("</td><td style=""width: 10px;"">")
                        If Company.Phone.Sort = "ASC" Then
                            __w.Write("<img src=""aspximages/sortup.gif"" width=""10"" height=""9"" border=""0"">")
                        ElseIf Company.Phone.Sort = "DESC" Then
                            __w.Write("<img src=""aspximages/sortdown.gif"" width=""10"" height=""9"" border=""0"">")
                        End If
                        __w.Write("</td></tr></thead></table>" & vbCrLf & vbTab & vbTab & "</div></td>" & vbCrLf & vbTab)
                    End If
                End If
                Company_list.ListOptions.Render("header", "right")
                __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</thead>" & vbCrLf & "<tbody><!-- Table body -->" & vbCrLf)
                ' When exporting every record, the stop position is the full total. Otherwise it
                ' is the last record of the current page, limited by the total.
                If Company.ExportAll AndAlso ew_NotEmpty(Company.Export) Then
                    Company_list.StopRec = Company_list.TotalRecs
                Else
                    ' Example: StartRec 21 and DisplayRecs 20 give 21+20-1 = 40. With TotalRecs
                    ' 55, StopRec is 40; with TotalRecs 30, the test fails and StopRec becomes 30.
                    If Company_list.TotalRecs > Company_list.StartRec + Company_list.DisplayRecs - 1 Then
                        Company_list.StopRec = Company_list.StartRec + Company_list.DisplayRecs - 1
                    Else
                        Company_list.StopRec = Company_list.TotalRecs
                    End If
                End If
                ' The reader can only move forward, so the rows before the page are read and
                ' counted without being rendered. For StartRec 21 this loop makes 20 reads.
                If Company_list.Recordset IsNot Nothing AndAlso Company_list.Recordset.HasRows Then
                    For k As Integer = 1 To Company_list.StartRec - 1
                        If Company_list.Recordset.Read() Then
                            Company_list.RecCnt += 1
                        End If
                    Next
                ElseIf Not Company.AllowAddDeleteRow AndAlso Company_list.StopRec = 0 Then
                    Company_list.StopRec = Company.GridAddRowCount
                End If
                ' An aggregate-init render runs once before the first data row, with attributes
                ' cleared first, and is separate from the per-row view renders inside the loop.
                Company.RowType = EW_ROWTYPE_AGGREGATEINIT
                Company.ResetAttrs()
                Company_list.RenderRow()
                ' RowCnt counts only the rows written to the page and feeds the row anchors, while
                ' RecCnt counts every record position including the skipped ones.
                Company_list.RowCnt = 0
                Dim isEof As Boolean = False
                ' Each pass advances one record position. Only positions at or after StartRec are
                ' written, so the loop ends after StopRec-StartRec+1 rendered rows.
                Do While Company_list.RecCnt < Company_list.StopRec
                    ' During grid add nothing is read. Once Read returns False, isEof stays True
                    ' and no further reads are attempted, but the loop keeps going until RecCnt
                    ' reaches StopRec.
                    If Company.CurrentAction <> "gridadd" AndAlso Not isEof Then isEof = Not Company_list.Recordset.Read()
                    Company_list.RecCnt += 1
                    If Company_list.RecCnt >= Company_list.StartRec Then
                        Company_list.RowCnt += 1
                        Company_list.KeyCount = ew_ConvertToInt(Company_list.RowIndex)
                        ' Attributes and the CSS class are cleared for every row, because Company
                        ' is reused for all rows and would otherwise carry the previous row's
                        ' settings.
                        Company.ResetAttrs()
                        Company.CssClass = ""
                        If Company.CurrentAction <> "gridadd" Then
                            Company_list.LoadRowValues(Company_list.Recordset)
                        End If
                        Company.RowType = EW_ROWTYPE_VIEW
                        ' The mouse and click handlers must be placed on RowAttrs before RenderRow
                        ' and before RowAttributes is written into the tr tag.
                        ew_SetAttr(Company.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})
                        Company_list.RenderRow()
                        Company_list.RenderListOptions()
                        __w.Write(vbCrLf & vbTab & "<tr")
                        __w.Write(Company.RowAttributes)
                        __w.Write(">" & vbCrLf)
                        Company_list.ListOptions.Render("body", "left")
                        If Company.Name_Unused.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Company.Name_Unused.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Company.Name_Unused.ViewAttributes)
                            __w.Write(">" & vbCrLf)
                            ' Field values are wrapped in an anchor only when the field has link
                            ' attributes; otherwise the list value is written bare.
                            If ew_NotEmpty(Company.Name_Unused.LinkAttributes) Then
                                __w.Write(vbCrLf & "<a")
                                __w.Write(Company.Name_Unused.LinkAttributes)
                                __w.Write(">")
                                __w.Write(Company.Name_Unused.ListViewValue)
                                __w.Write("</a>" & vbCrLf)
                            Else
                                __w.Write(Company.Name_Unused.ListViewValue)
                                __w.Write(vbCrLf)
                            End If
                            ' An anchor named after the page object and the rendered row count
                            ' follows the first column; the third rendered row is named
                            ' PageObjName plus "_row_3".
                            __w.Write(vbCrLf & "</div>" & vbCrLf & "<a name=""")
                            __w.Write(Company_list.PageObjName & "_row_" & Company_list.RowCnt)
                            __w.Write(""" id=""")
                            __w.Write(Company_list.PageObjName & "_row_" & Company_list.RowCnt)
                            __w.Write("""></a></td>" & vbCrLf & vbTab)
                        End If
                        If Company.CompanyCode.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Company.CompanyCode.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Company.CompanyCode.ViewAttributes)
                            __w.Write(">" & vbCrLf)
                            If ew_NotEmpty(Company.CompanyCode.LinkAttributes) Then
                                __w.Write(vbCrLf & "<a")
                                __w.Write(Company.CompanyCode.LinkAttributes)
                                __w.Write(">")
                                __w.Write(Company.CompanyCode.ListViewValue)
                                __w.Write("</a>" & vbCrLf)
                            Else
                                __w.Write(Company.CompanyCode.ListViewValue)
                                __w.Write(vbCrLf)
                            End If
                            __w.Write(vbCrLf & "</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If Company.CountryID.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Company.CountryID.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Company.CountryID.ViewAttributes)
                            __w.Write(">")
                            __w.Write(Company.CountryID.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If Company.CityID.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Company.CityID.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Company.CityID.ViewAttributes)
                            __w.Write(">")
                            __w.Write(Company.CityID.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If Company.HotLine.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Company.HotLine.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Company.HotLine.ViewAttributes)
                            __w.Write(">")
                            __w.Write(Company.HotLine.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        If Company.Phone.Visible Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td")
                            __w.Write(Company.Phone.CellAttributes)
                            __w.Write(">" & vbCrLf & "<div")
                            __w.Write(Company.Phone.ViewAttributes)
                            __w.Write(">")
                            __w.Write(Company.Phone.ListViewValue)
                            __w.Write("</div>" & vbCrLf & "</td>" & vbCrLf & vbTab)
                        End If
                        Company_list.ListOptions.Render("body", "right")
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf)
                    End If
                Loop
                __w.Write(vbCrLf & "</tbody>" & vbCrLf & "</table>" & vbCrLf)
            End If
            __w.Write(vbCrLf & "</div>" & vbCrLf & "</form>" & vbCrLf)
            ' The recordset is released right after the grid form, whether or not any rows were
            ' read, because nothing below uses it.
            If Company_list.Recordset IsNot Nothing Then
                Company_list.Recordset.Close()
                Company_list.Recordset.Dispose()
            End If
            ' The lower panel repeats the upper pager and add links, but only when records exist
            ' and no export is running.
            If Company_list.TotalRecs > 0 Then
                If ew_Empty(Company.Export) Then
                    __w.Write(vbCrLf & "<div class=""ewGridLowerPanel"">" & vbCrLf)
                    If Company.CurrentAction <> "gridadd" AndAlso Company.CurrentAction <> "gridedit" Then
                        __w.Write(vbCrLf & "<form name=""ewpagerform"" id=""ewpagerform"" class=""ewForm"">" & vbCrLf & "<table border=""0"" cellspacing=""0"" cellpadding=""0"" class=""ewPager"">" & vbCrLf & vbTab & "<tr>" & vbCrLf & vbTab & vbTab & "<td>" & vbCrLf)
                        ' This normally finds the pager built for the upper panel and reuses it; a
                        ' new one is created only if none exists yet.
                        If Company_list.Pager Is Nothing Then Company_list.Pager = New cPrevNextPager(Company_list.StartRec, Company_list.DisplayRecs, Company_list.TotalRecs)
                        If Company_list.Pager.RecordCount > 0 Then
                            __w.Write(vbCrLf & vbTab & "<table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td><span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Page"))
                            __w.Write("&nbsp;</span></td>" & vbCrLf & "<!--first page button-->" & vbCrLf & vbTab)
                            If Company_list.Pager.FirstButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(Company_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(Company_list.Pager.FirstButton.Start)
                                __w.Write("""><img src=""aspximages/first.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/firstdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerFirst"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--previous page button-->" & vbCrLf & vbTab)
                            If Company_list.Pager.PrevButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(Company_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(Company_list.Pager.PrevButton.Start)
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
                            __w.Write(Company_list.Pager.CurrentPage)
                            __w.Write(""" size=""4"" /></td>" & vbCrLf & "<!--next page button-->" & vbCrLf & vbTab)
                            If Company_list.Pager.NextButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(Company_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(Company_list.Pager.NextButton.Start)
                                __w.Write("""><img src=""aspximages/next.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></a></td>" & vbCrLf & vbTab)
                            Else
                                __w.Write(vbCrLf & vbTab & "<td><img src=""aspximages/nextdisab.gif"" alt=""")
                                __w.Write(Language.Phrase("PagerNext"))
                                __w.Write(""" width=""16"" height=""16"" border=""0""></td>" & vbCrLf & vbTab)
                            End If
                            __w.Write(vbCrLf & "<!--last page button-->" & vbCrLf & vbTab)
                            If Company_list.Pager.LastButton.Enabled Then
                                __w.Write(vbCrLf & vbTab & "<td><a href=""")
                                __w.Write(Company_list.PageUrl)
                                __w.Write("start=")
                                __w.Write(Company_list.Pager.LastButton.Start)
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
                            __w.Write(Company_list.Pager.PageCount)
                            __w.Write("</span></td>" & vbCrLf & vbTab & "</tr></table>" & vbCrLf & vbTab & "</td>" & vbTab & vbCrLf & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & "<td>" & vbCrLf & vbTab & "<span class=""aspnetmaker"">")
                            __w.Write(Language.Phrase("Record"))
                            __w.Write("&nbsp;")
                            __w.Write(Company_list.Pager.FromIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("To"))
                            __w.Write("&nbsp;")
                            __w.Write(Company_list.Pager.ToIndex)
                            __w.Write("&nbsp;")
                            __w.Write(Language.Phrase("Of"))
                            __w.Write("&nbsp;")
                            __w.Write(Company_list.Pager.RecordCount)
                            __w.Write("</span>" & vbCrLf)
                        Else
                            If Security.CanList Then
                                If Company_list.SearchWhere = "0=101" Then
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
                        ' Always true at this point, because the whole lower panel is already
                        ' inside a TotalRecs > 0 check.
                        If Company_list.TotalRecs > 0 Then
                            __w.Write(vbCrLf & vbTab & vbTab & "<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>" & vbCrLf & vbTab & vbTab & "<td><table border=""0"" cellspacing=""0"" cellpadding=""0""><tr><td>")
                            __w.Write(Language.Phrase("RecordsPerPage"))
                            __w.Write("&nbsp;</td><td>" & vbCrLf & "<input type=""hidden"" id=""t"" name=""t"" value=""Company"" />" & vbCrLf & "<select name=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" id=""")
                            __w.Write("RecPerPage")
                            __w.Write(""" onchange=""this.form.submit();"" class=""aspnetmaker"">" & vbCrLf & "<option value=""20""")
                            If Company_list.DisplayRecs = 20 Then __w.Write(" selected=""selected""")
                            __w.Write(">20</option>" & vbCrLf & "<option value=""50""")
                            If Company_list.DisplayRecs = 50 Then __w.Write(" selected=""selected""")
                            __w.Write(">50</option>" & vbCrLf & "<option value=""100""")
                            If Company_list.DisplayRecs = 100 Then __w.Write(" selected=""selected""")
                            __w.Write(">100</option>" & vbCrLf & "<option value=""1000""")
                            If Company_list.DisplayRecs = 1000 Then __w.Write(" selected=""selected""")
                            __w.Write(">1000</option>" & vbCrLf & "<option value=""ALL""")
                            If Company.RecordsPerPage = -1 Then __w.Write(" selected=""selected""")
                            __w.Write(">")
                            __w.Write(Language.Phrase("AllRecords"))
                            __w.Write("</option>" & vbCrLf & "</select></td></tr></table>" & vbCrLf & vbTab & vbTab & "</td>" & vbCrLf)
                        End If
                        __w.Write(vbCrLf & vbTab & "</tr>" & vbCrLf & "</table>" & vbCrLf & "</form>" & vbCrLf)
                    End If
                    __w.Write(vbCrLf & "<div class=""aspnetmaker"">" & vbCrLf)
                    If Security.CanAdd Then
                        __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                        __w.Write(Company_list.AddUrl)
                        __w.Write(""">")
                        __w.Write(Language.Phrase("AddLink"))
                        __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                        If CompanyDictionary.DetailAdd AndAlso Security.AllowAdd("CompanyDictionary") Then
                            __w.Write(vbCrLf & "<a class=""ewGridLink"" href=""")
                            __w.Write(Company.AddUrl & "?showdetail=CompanyDictionary")
                            __w.Write(""">")
                            __w.Write(Language.Phrase("AddLink"))
                            __w.Write("&nbsp;")
                            __w.Write(Company.TableCaption)
                            __w.Write("/")
                            __w.Write(CompanyDictionary.TableCaption)
                            __w.Write("</a>&nbsp;&nbsp;" & vbCrLf)
                        End If
                    End If
                    __w.Write(vbCrLf & "</div>" & vbCrLf & "</div>" & vbCrLf)
                End If
            End If
            __w.Write(vbCrLf & "</td></tr></table>" & vbCrLf)
            ' On a plain view with no pending action, this script call pairs x_CityID with
            ' x_CountryID and x_CountryID with itself, matching the onchange handler set on the
            ' country select.
            If Company.Export = "" AndAlso Company.CurrentAction = "" Then __w.Write(vbCrLf & "<script language=""JavaScript"" type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf & "ew_UpdateOpts([['x_CityID','x_CountryID',false],['x_CountryID','x_CountryID',false]]);" & vbCrLf & "//-->" & vbCrLf & "</script>" & vbCrLf)
            Company_list.ShowPageFooter()
            ' The last fixed text range starts at 1660, right after the search panel's range, and
            ' is written only when not exporting.
            If ew_Empty(Company.Export) Then Me.WriteUTF8ResourceString(__w, 1660, 459, True)
        End Sub

        ''' <summary>
        ''' Builds the page's control tree: sets the code page and master page, then registers the
        ''' template for the "Content" placeholder, whose builder installs __RenderContent as the
        ''' render method.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As Companylist)
            ' Code page 65001 is UTF-8, which matches the UTF-8 resource text written by the
            ' render method.
            __ctrl.CodePage = 65001
            __ctrl.MasterPageFile = "masterpage.master"
            ' Culture is set up before the content template is added, so culture-dependent work
            ' during rendering runs with it in place.
            Me.InitializeCulture()
            Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf Me.__BuildControlContent)))
            Dim parser As System.Web.UI.IParserAccessor = __ctrl
            parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
        End Sub

        ''' <summary>
        ''' Runs base setup first, then attaches the shared string resource before the tree is
        ''' built, because rendering reads fixed text from it by offset. The shared file
        ''' dependencies are attached last.
        ''' </summary>
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -1031269164
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
