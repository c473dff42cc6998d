' Renders an add-record form for the HomeSection table as the Content region of masterpage.master.
' The constructor fills three shared fields on first construction (the string resource and a
' wrapped list of six file dependencies). FrameworkInitialize then points each new instance at
' that resource, builds the control tree and re-registers the dependencies. The control tree gives
' the Content slot a template whose builder installs __RenderContent as a render delegate, so the
' whole region is written straight to the HtmlTextWriter instead of being built from child
' controls. __RenderContent interleaves static chunks read from the resource by offset and length
' with live captions, values and attributes from the HomeSection field objects: validation script,
' heading and back link, one table row per visible field, submit button and footer.
Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope()> _
Public Class HomeSectionadd
    Inherits Global.HomeSectionadd

    ''' <summary>
    ''' Shared by every instance of the class. Once it is True, later constructors skip the resource
    ''' read and the dependency list and reuse the two fields below.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Filled from ReadStringResource on first construction and handed to SetStringResourcePointer
    ''' in FrameworkInitialize. Each WriteUTF8ResourceString call in __RenderContent reads a byte
    ''' range from it.
    ''' </summary>
    Private Shared __stringResource As Object
    ''' <summary>
    ''' Holds the wrapped form of the six paths listed in the constructor. FrameworkInitialize adds
    ''' it to each instance, so a change to any of those files affects every page object built
    ''' afterwards.
    ''' </summary>
    Private Shared __fileDependencies As Object

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' This is set on every construction, outside the first-time block, so each instance knows
        ' its own path. The same path is also the first dependency listed below.
        Me.AppRelativeVirtualPath = "~/Admin/HomeSectionadd.aspx"
        If Not __initialized Then
            __stringResource = Me.ReadStringResource()
            ' In Visual Basic the bound in New String(5) is the upper index, so the array has six
            ' slots, 0 through 5, which exactly matches the six assignments that follow. Adding a
            ' seventh dependency needs the bound raised to 6.
            Dim dependencies As String() = New String(5) {}
            ' The dependencies are the page markup, the menu user control, the master page, and
            ' the code files behind each of them.
            dependencies(0) = "~/Admin/HomeSectionadd.aspx"
            dependencies(1) = "~/Admin/ewmenu.ascx"
            dependencies(2) = "~/Admin/ewmenu.ascx.vb"
            dependencies(3) = "~/Admin/masterpage.master"
            dependencies(4) = "~/Admin/masterpage.master.vb"
            dependencies(5) = "~/Admin/HomeSectionadd.aspx.vb"
            __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' ScriptTimeout is measured in seconds. It is assigned on every construction, not only
        ' inside the first-time block.
        Me.Server.ScriptTimeout = 30000000
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlContent(ByVal __ctrl As System.Web.UI.Control)
        __ctrl.SetRenderMethodDelegate(New System.Web.UI.RenderMethod(AddressOf __RenderContent))
    End Sub

    ''' <summary>
    ''' The output is built purely by writing in sequence, so the order of these calls is the order
    ''' of the HTML. The resource chunks are contiguous: 2119+819=2938, 2938+327=3265,
    ''' 3265+1111=4376, 4376+1319=5695, 5695+453=6148, 6148+269=6417, 6417+269=6686, and 6686+270
    ''' ends at 6956. Moving or resizing one chunk shifts every later offset. parameterContainer is
    ''' not used.
    ''' </summary>
    Private Sub __RenderContent(ByVal __w As System.Web.UI.HtmlTextWriter, ByVal parameterContainer As System.Web.UI.Control)
        Me.WriteUTF8ResourceString(__w, 2119, 819, True)
        ' Each caption is passed through ew_JsEncode2 because it lands inside a double-quoted
        ' JavaScript string. The next literal written after it opens with a closing quote and
        ' parenthesis.
        __w.Write(ew_JsEncode2(HomeSection.Title_AR.FldCaption))
        Me.WriteUTF8ResourceString(__w, 2938, 327, True)
        __w.Write(ew_JsEncode2(HomeSection.LinkAR.FldCaption))
        ' Each literal starts by closing the ew_OnError call left open by the previous write, then
        ' emits the next check. It ends with an unterminated string that the following caption and
        ' the following literal complete. Title_AR, LinkAR, Sort_AR and Sort_EN are the fields
        ' checked for a value here. They are also the four rows that print FieldRequiredIndicator
        ' below.
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort_AR""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
        __w.Write(ew_JsEncode2(HomeSection.Sort_AR.FldCaption))
        ' This is the second check on Sort_AR. The value must pass ew_CheckInteger, and the error
        ' text is FldErrMsg instead of the caption. Hidden inputs skip only this integer check;
        ' the required check just above has no such exception.
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort_AR""];" & vbCrLf & vbTab & vbTab & "if (elm && elm.type != ""hidden"" && !ew_CheckInteger(elm.value)) // skip hidden field" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, """)
        __w.Write(ew_JsEncode2(HomeSection.Sort_AR.FldErrMsg))
        ' Sort_EN is given the same pair of checks as Sort_AR, with a required test followed by an
        ' integer test.
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort_EN""];" & vbCrLf & vbTab & vbTab & "if (elm && !ew_HasValue(elm))" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, ewLanguage.Phrase(""EnterRequiredField"") + "" - ")
        __w.Write(ew_JsEncode2(HomeSection.Sort_EN.FldCaption))
        __w.Write(""");" & vbCrLf & vbTab & vbTab & "elm = fobj.elements[""x"" + infix + ""_Sort_EN""];" & vbCrLf & vbTab & vbTab & "if (elm && elm.type != ""hidden"" && !ew_CheckInteger(elm.value)) // skip hidden field" & vbCrLf & vbTab & vbTab & vbTab & "return ew_OnError(this, elm, """)
        __w.Write(ew_JsEncode2(HomeSection.Sort_EN.FldErrMsg))
        Me.WriteUTF8ResourceString(__w, 3265, 1111, True)
        ' This is JavaScript output, not a server-side assignment. It sets ValidateRequired on the
        ' client-side HomeSection_add object between two resource chunks.
        __w.Write(vbCrLf & "HomeSection_add.ValidateRequired = true; // uses JavaScript validation" & vbCrLf)
        Me.WriteUTF8ResourceString(__w, 4376, 1319, True)
        ' The heading reads as the Add phrase, a non-breaking space, the table-type phrase and
        ' then the table caption, with no separator between the last two.
        __w.Write(Language.Phrase("Add"))
        __w.Write("&nbsp;")
        __w.Write(Language.Phrase("TblTypeTABLE"))
        __w.Write(HomeSection.TableCaption)
        __w.Write("</p>" & vbCrLf & "<p class=""aspnetmaker""><a href=""")
        ' ReturnUrl is written as-is into the href attribute of the back link.
        __w.Write(HomeSection.ReturnUrl)
        __w.Write(""">")
        __w.Write(Language.Phrase("GoBack"))
        __w.Write("</a></p>" & vbCrLf)
        ' Unlike the surrounding writes, these two calls take no writer. They are made after the
        ' back link and before the chunk that precedes the field rows.
        HomeSection_add.ShowPageHeader()
        HomeSection_add.ShowMessage()
        Me.WriteUTF8ResourceString(__w, 5695, 453, True)
        ' Every field block follows one pattern. A row with id r_<field> is emitted only when the
        ' field is Visible, and its input is named and identified x_<field>. The validation script
        ' looks inputs up by "x" + infix + field name, so renaming the x_ inputs for the Sort
        ' fields would break those checks.
        If HomeSection.Position.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Position""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Position.FldCaption)
            ' CellAttributes is written right after "<td" with no space in between. A non-empty
            ' value must therefore begin with its own space, or it fuses with the tag name. The
            ' same holds for RowAttributes after the row id and for EditAttributes after a closing
            ' quote.
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Position.CellAttributes)
            __w.Write("><span id=""el_Position"">" & vbCrLf & "<input type=""text"" name=""x_Position"" id=""x_Position"" size=""85"" value=""")
            ' EditValue sits inside the double-quoted value attribute. EditAttributes follows
            ' straight after the closing quote written next.
            __w.Write(HomeSection.Position.EditValue)
            __w.Write("""")
            __w.Write(HomeSection.Position.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.Position.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If HomeSection.Title_AR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Title_AR""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Title_AR.FldCaption)
            ' The required indicator appears only on Title_AR, LinkAR, Sort_AR and Sort_EN. These
            ' are the same fields that the emitted script checks with ew_HasValue.
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Title_AR.CellAttributes)
            __w.Write("><span id=""el_Title_AR"">" & vbCrLf & "<input type=""text"" name=""x_Title_AR"" id=""x_Title_AR"" size=""85"" value=""")
            __w.Write(HomeSection.Title_AR.EditValue)
            __w.Write("""")
            __w.Write(HomeSection.Title_AR.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.Title_AR.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If HomeSection.Title_EN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Title_EN""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Title_EN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Title_EN.CellAttributes)
            __w.Write("><span id=""el_Title_EN"">" & vbCrLf & "<input type=""text"" name=""x_Title_EN"" id=""x_Title_EN"" size=""85"" value=""")
            __w.Write(HomeSection.Title_EN.EditValue)
            __w.Write("""")
            __w.Write(HomeSection.Title_EN.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.Title_EN.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' The Photo row has two parts. The old_x_Photo div shows the stored value, and the
        ' new_x_Photo div holds the upload controls.
        If HomeSection.Photo.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Photo""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Photo.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Photo.CellAttributes)
            __w.Write("><span id=""el_Photo"">" & vbCrLf & "<div id=""old_x_Photo"">" & vbCrLf)
            ' The stored value is shown only when Upload.DbValue is not DBNull. It is wrapped in
            ' an anchor only when LinkAttributes is non-empty according to ew_NotEmpty; otherwise
            ' EditValue is written bare.
            If ew_NotEmpty(HomeSection.Photo.LinkAttributes) Then
                If Not IsDBNull(HomeSection.Photo.Upload.DbValue) Then
                    __w.Write(vbCrLf & "<a")
                    __w.Write(HomeSection.Photo.LinkAttributes)
                    __w.Write(">")
                    __w.Write(HomeSection.Photo.EditValue)
                    __w.Write("</a>" & vbCrLf)
                End If
            Else
                If Not IsDBNull(HomeSection.Photo.Upload.DbValue) Then
                    __w.Write(HomeSection.Photo.EditValue)
                    __w.Write(vbCrLf)
                End If
            End If
            __w.Write(vbCrLf & "</div>" & vbCrLf & "<div id=""new_x_Photo"">" & vbCrLf)
            ' With an existing value, three radios named a_Photo offer Keep (1, preselected),
            ' Remove (2) and Replace (3). With no value, a hidden a_Photo fixed at 3 is written
            ' instead, so the form posts an a_Photo value in both cases.
            If Not IsDBNull(HomeSection.Photo.Upload.DbValue) Then
                __w.Write(vbCrLf & "<label><input type=""radio"" name=""a_Photo"" id=""a_Photo"" value=""1"" checked=""checked"">")
                __w.Write(Language.Phrase("Keep"))
                __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_Photo"" id=""a_Photo"" value=""2"">")
                __w.Write(Language.Phrase("Remove"))
                __w.Write("</label>&nbsp;" & vbCrLf & "<label><input type=""radio"" name=""a_Photo"" id=""a_Photo"" value=""3"">")
                __w.Write(Language.Phrase("Replace"))
                __w.Write("</label><br />" & vbCrLf)
            Else
                __w.Write(vbCrLf & "<input type=""hidden"" name=""a_Photo"" id=""a_Photo"" value=""3"">" & vbCrLf)
            End If
            ' This is assigned just before the file input's EditAttributes is written. Choosing a
            ' file then selects the third radio, Replace. When only the hidden a_Photo exists,
            ' there is no third element, so the guard skips the assignment.
            HomeSection.Photo.EditAttrs("onchange") = "if (this.form.a_Photo[2]) this.form.a_Photo[2].checked=true;"
            __w.Write(vbCrLf & "<input type=""file"" name=""x_Photo"" id=""x_Photo""")
            __w.Write(HomeSection.Photo.EditAttributes)
            __w.Write(">" & vbCrLf & "</div>" & vbCrLf & "</span>")
            __w.Write(HomeSection.Photo.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If HomeSection.Caption_AR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Caption_AR""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Caption_AR.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Caption_AR.CellAttributes)
            __w.Write("><span id=""el_Caption_AR"">" & vbCrLf & "<input type=""text"" name=""x_Caption_AR"" id=""x_Caption_AR"" size=""85"" value=""")
            __w.Write(HomeSection.Caption_AR.EditValue)
            __w.Write("""")
            __w.Write(HomeSection.Caption_AR.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.Caption_AR.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If HomeSection.Caption_EN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Caption_EN""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Caption_EN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Caption_EN.CellAttributes)
            __w.Write("><span id=""el_Caption_EN"">" & vbCrLf & "<input type=""text"" name=""x_Caption_EN"" id=""x_Caption_EN"" size=""85"" value=""")
            __w.Write(HomeSection.Caption_EN.EditValue)
            __w.Write("""")
            __w.Write(HomeSection.Caption_EN.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.Caption_EN.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' The textarea has 35 columns and 4 rows. The read-only branch passes those same two
        ' numbers, each multiplied by a client-side factor, to ew_ReadOnlyTextArea. The script is
        ' wrapped in HTML comment markers.
        If HomeSection.Description_AR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Description_AR""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Description_AR.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Description_AR.CellAttributes)
            __w.Write("><span id=""el_Description_AR"">" & vbCrLf & "<textarea name=""x_Description_AR"" id=""x_Description_AR"" cols=""35"" rows=""4""")
            __w.Write(HomeSection.Description_AR.EditAttributes)
            __w.Write(">")
            __w.Write(HomeSection.Description_AR.EditValue)
            __w.Write("</textarea>" & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf)
            If HomeSection.Description_AR.ReadOnly Then
                __w.Write(vbCrLf & "new ew_ReadOnlyTextArea('x_Description_AR', 35*_width_multiplier, 4*_height_multiplier);" & vbCrLf)
            Else
                ' For an editable field, a 269-byte resource chunk is written instead. The
                ' Description_EN block below uses another chunk of the same length.
                Me.WriteUTF8ResourceString(__w, 6148, 269, True)
            End If
            __w.Write(vbCrLf & "-->" & vbCrLf & "</script>" & vbCrLf & "</span>")
            __w.Write(HomeSection.Description_AR.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If HomeSection.Description_EN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Description_EN""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Description_EN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Description_EN.CellAttributes)
            __w.Write("><span id=""el_Description_EN"">" & vbCrLf & "<textarea name=""x_Description_EN"" id=""x_Description_EN"" cols=""35"" rows=""4""")
            __w.Write(HomeSection.Description_EN.EditAttributes)
            __w.Write(">")
            __w.Write(HomeSection.Description_EN.EditValue)
            __w.Write("</textarea>" & vbCrLf & "<script type=""text/javascript"">" & vbCrLf & "<!--" & vbCrLf)
            If HomeSection.Description_EN.ReadOnly Then
                __w.Write(vbCrLf & "new ew_ReadOnlyTextArea('x_Description_EN', 35*_width_multiplier, 4*_height_multiplier);" & vbCrLf)
            Else
                Me.WriteUTF8ResourceString(__w, 6417, 269, True)
            End If
            __w.Write(vbCrLf & "-->" & vbCrLf & "</script>" & vbCrLf & "</span>")
            __w.Write(HomeSection.Description_EN.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If HomeSection.LinkAR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_LinkAR""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.LinkAR.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.LinkAR.CellAttributes)
            __w.Write("><span id=""el_LinkAR"">" & vbCrLf & "<input type=""text"" name=""x_LinkAR"" id=""x_LinkAR"" size=""85"" value=""")
            __w.Write(HomeSection.LinkAR.EditValue)
            __w.Write("""")
            __w.Write(HomeSection.LinkAR.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.LinkAR.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If HomeSection.LinkEN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_LinkEN""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.LinkEN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.LinkEN.CellAttributes)
            __w.Write("><span id=""el_LinkEN"">" & vbCrLf & "<input type=""text"" name=""x_LinkEN"" id=""x_LinkEN"" size=""85"" value=""")
            __w.Write(HomeSection.LinkEN.EditValue)
            __w.Write("""")
            __w.Write(HomeSection.LinkEN.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.LinkEN.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If HomeSection.BootStrapIcon.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_BootStrapIcon""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.BootStrapIcon.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.BootStrapIcon.CellAttributes)
            ' BootStrapIcon and the two Sort inputs are sized at 30 characters, while the other
            ' text inputs use 85.
            __w.Write("><span id=""el_BootStrapIcon"">" & vbCrLf & "<input type=""text"" name=""x_BootStrapIcon"" id=""x_BootStrapIcon"" size=""30"" value=""")
            __w.Write(HomeSection.BootStrapIcon.EditValue)
            __w.Write("""")
            __w.Write(HomeSection.BootStrapIcon.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.BootStrapIcon.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If HomeSection.Sort_AR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Sort_AR""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Sort_AR.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Sort_AR.CellAttributes)
            __w.Write("><span id=""el_Sort_AR"">" & vbCrLf & "<input type=""text"" name=""x_Sort_AR"" id=""x_Sort_AR"" size=""30"" value=""")
            __w.Write(HomeSection.Sort_AR.EditValue)
            __w.Write("""")
            __w.Write(HomeSection.Sort_AR.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.Sort_AR.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If HomeSection.Sort_EN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Sort_EN""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Sort_EN.FldCaption)
            __w.Write(Language.Phrase("FieldRequiredIndicator"))
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Sort_EN.CellAttributes)
            __w.Write("><span id=""el_Sort_EN"">" & vbCrLf & "<input type=""text"" name=""x_Sort_EN"" id=""x_Sort_EN"" size=""30"" value=""")
            __w.Write(HomeSection.Sort_EN.EditValue)
            __w.Write("""")
            __w.Write(HomeSection.Sort_EN.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.Sort_EN.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' Show_AR, Show_EN, Special_AR and Special_EN are single checkboxes whose submitted value
        ' is 1. An unchecked checkbox is not posted at all.
        If HomeSection.Show_AR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Show_AR""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Show_AR.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Show_AR.CellAttributes)
            __w.Write("><span id=""el_Show_AR"">" & vbCrLf)
            ' A box is ticked only when CurrentValue matches "1" through ew_SameStr. Both branches
            ' assign selwrk, so a checked state from an earlier checkbox never carries into this
            ' one.
            If ew_SameStr(HomeSection.Show_AR.CurrentValue, "1") Then
                selwrk = " checked=""checked"""
            Else
                selwrk = ""
            End If
            __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Show_AR"" id=""x_Show_AR"" value=""1""")
            __w.Write(selwrk)
            __w.Write(HomeSection.Show_AR.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.Show_AR.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If HomeSection.Show_EN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Show_EN""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Show_EN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Show_EN.CellAttributes)
            __w.Write("><span id=""el_Show_EN"">" & vbCrLf)
            If ew_SameStr(HomeSection.Show_EN.CurrentValue, "1") Then
                selwrk = " checked=""checked"""
            Else
                selwrk = ""
            End If
            __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Show_EN"" id=""x_Show_EN"" value=""1""")
            __w.Write(selwrk)
            __w.Write(HomeSection.Show_EN.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.Show_EN.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If HomeSection.Special_AR.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Special_AR""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Special_AR.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Special_AR.CellAttributes)
            __w.Write("><span id=""el_Special_AR"">" & vbCrLf)
            If ew_SameStr(HomeSection.Special_AR.CurrentValue, "1") Then
                selwrk = " checked=""checked"""
            Else
                selwrk = ""
            End If
            __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Special_AR"" id=""x_Special_AR"" value=""1""")
            __w.Write(selwrk)
            __w.Write(HomeSection.Special_AR.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.Special_AR.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        If HomeSection.Special_EN.Visible Then
            __w.Write(vbCrLf & vbTab & "<tr id=""r_Special_EN""")
            __w.Write(HomeSection.RowAttributes)
            __w.Write(">" & vbCrLf & vbTab & vbTab & "<td class=""ewTableHeader"">")
            __w.Write(HomeSection.Special_EN.FldCaption)
            __w.Write("</td>" & vbCrLf & vbTab & vbTab & "<td")
            __w.Write(HomeSection.Special_EN.CellAttributes)
            __w.Write("><span id=""el_Special_EN"">" & vbCrLf)
            If ew_SameStr(HomeSection.Special_EN.CurrentValue, "1") Then
                selwrk = " checked=""checked"""
            Else
                selwrk = ""
            End If
            __w.Write(vbCrLf & "<input type=""checkbox"" name=""x_Special_EN"" id=""x_Special_EN"" value=""1""")
            __w.Write(selwrk)
            __w.Write(HomeSection.Special_EN.EditAttributes)
            __w.Write(" />" & vbCrLf & "</span>")
            __w.Write(HomeSection.Special_EN.CustomMsg)
            __w.Write("</td>" & vbCrLf & vbTab & "</tr>" & vbCrLf)
        End If
        ' This closes the field table, its div and the enclosing table, then writes the single
        ' submit button named btnAction and the closing form tag.
        __w.Write(vbCrLf & "</table>" & vbCrLf & "</div>" & vbCrLf & "</td></tr></table>" & vbCrLf & "<p />" & vbCrLf & "<input type=""submit"" name=""btnAction"" id=""btnAction"" value=""")
        ' The button caption is the AddBtn phrase passed through ew_BtnCaption before it is
        ' written into the value attribute.
        __w.Write(ew_BtnCaption(Language.Phrase("AddBtn")))
        __w.Write(""" />" & vbCrLf & "</form>" & vbCrLf)
        ' The footer call comes after the form closes and before the last resource chunk, which
        ' ends at byte 6956.
        HomeSection_add.ShowPageFooter()
        Me.WriteUTF8ResourceString(__w, 6686, 270, True)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub __BuildControlTree(ByVal __ctrl As HomeSectionadd)
        ' Code page 65001 is UTF-8, which matches the UTF-8 resource writes used during rendering.
        __ctrl.CodePage = 65001
        ' The master page path is relative to this page's folder, ~/Admin, and it is also listed
        ' among the file dependencies.
        __ctrl.MasterPageFile = "masterpage.master"
        Me.InitializeCulture()
        ' The template is registered under the name Content. The master page's placeholder with
        ' that ID receives it, and __BuildControlContent runs when it is instantiated.
        Me.AddContentTemplate("Content", New System.Web.UI.CompiledTemplateBuilder(New System.Web.UI.BuildTemplateMethod(AddressOf __BuildControlContent)))
        Dim parser As System.Web.UI.IParserAccessor = __ctrl
        ' A line break is the only parsed child added directly to the page itself.
        parser.AddParsedSubObject(New System.Web.UI.LiteralControl(vbCrLf))
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        Me.SetStringResourcePointer(__stringResource, 0)
        Me.__BuildControlTree(Me)
        Me.AddWrappedFileDependencies(__fileDependencies)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Function GetTypeHashCode() As Integer
        Return 1802763528
    End Function

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
