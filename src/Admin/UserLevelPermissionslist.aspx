<%@ Page Language="vb" AutoEventWireup="true" CodeBehind="UserLevelPermissionslist.aspx.vb" Inherits="UserLevelPermissionslist" MasterPageFile="masterpage.master" CodePage="65001" %>
<asp:Content ID="Content" ContentPlaceHolderID="Content" Runat="Server">
<% If ew_Empty(UserLevelPermissions.Export) Then %>
<script type="text/javascript">
<!--

// As of version 4.x, NS has a popup bug that requires the window to be resized in
// order for hidden layers to get redrawn properly, so if this is the case we need
// reload the page either if there is a resize, or if it automatically resized.

var ewLayerResizeFlag = false;
var ewLayerAddCnt = 4;
if (window.captureEvents && navigator.appName != "Microsoft Internet Explorer") {
	if (parseInt(navigator.appVersion) < 5) {
		window.captureEvents(Event.RESIZE);
		window.onresize = ReloadPage;
		window.innerWidth0 = window.innerWidth;
		window.innerHeight0 = window.innerHeight;
	}
	ewLayerResizeFlag = true;
}
function ReloadPage() {
	if (window.innerWidth != window.innerWidth0 || window.innerHeight != window.innerHeight0) location.reload()
}

// Set columns visibility
var EW_COLUMN_COUNT;

// Write your client script here, no need to add script tags.

//-->
</script>
<script type="text/javascript">
<!--
UserLevelPermissions_list.ValidateRequired = true; // uses JavaScript validation
//-->
</script>
<% End If %>
<%
UserLevelPermissions_list.Recordset = UserLevelPermissions_list.LoadRecordset()
UserLevelPermissions_list.StartRec = 1
If UserLevelPermissions_list.DisplayRecs <= 0 Then
	UserLevelPermissions_list.DisplayRecs = UserLevelPermissions_list.TotalRecs
End If
If Not (UserLevelPermissions.ExportAll AndAlso ew_NotEmpty(UserLevelPermissions.Export)) Then
	UserLevelPermissions_list.SetUpStartRec() ' Set up start record position
End If
%>
<p class="aspnetmaker ewTitle" style="white-space: nowrap;"><%= Language.Phrase("TblTypeTABLE") %><%= UserLevelPermissions.TableCaption %>
&nbsp;&nbsp;<% UserLevelPermissions_list.ExportOptions.Render("body") %>
</p>
<% UserLevelPermissions_list.ShowPageHeader() %>
<% UserLevelPermissions_list.ShowMessage() %>
<br />
<table cellspacing="0" class="ewGrid"><tr><td class="ewGridContent">
<% If ew_Empty(UserLevelPermissions.Export) Then %>
<div class="ewGridUpperPanel">
<% If UserLevelPermissions.CurrentAction <> "gridadd" AndAlso UserLevelPermissions.CurrentAction <> "gridedit" Then%>
<form name="ewpagerform" id="ewpagerform" class="ewForm">
<table border="0" cellspacing="0" cellpadding="0" class="ewPager">
	<tr>
		<td>
<% If UserLevelPermissions_list.Pager Is Nothing Then UserLevelPermissions_list.Pager = New cPrevNextPager(UserLevelPermissions_list.StartRec, UserLevelPermissions_list.DisplayRecs, UserLevelPermissions_list.TotalRecs) %>
<% If UserLevelPermissions_list.Pager.RecordCount > 0 Then %>
	<table border="0" cellspacing="0" cellpadding="0"><tr><td><span class="aspnetmaker"><%= Language.Phrase("Page") %>&nbsp;</span></td>
<!--first page button-->
	<% If UserLevelPermissions_list.Pager.FirstButton.Enabled Then %>
	<td><a href="<%= UserLevelPermissions_list.PageUrl %>start=<%= UserLevelPermissions_list.Pager.FirstButton.Start %>"><img src="aspximages/first.gif" alt="<%= Language.Phrase("PagerFirst") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/firstdisab.gif" alt="<%= Language.Phrase("PagerFirst") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--previous page button-->
	<% If UserLevelPermissions_list.Pager.PrevButton.Enabled Then %>
	<td><a href="<%= UserLevelPermissions_list.PageUrl %>start=<%= UserLevelPermissions_list.Pager.PrevButton.Start %>"><img src="aspximages/prev.gif" alt="<%= Language.Phrase("PagerPrevious") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/prevdisab.gif" alt="<%= Language.Phrase("PagerPrevious") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--current page number-->
	<td><input type="text" name="<%= EW_TABLE_PAGE_NO %>" id="<%= EW_TABLE_PAGE_NO %>" value="<%= UserLevelPermissions_list.Pager.CurrentPage %>" size="4" /></td>
<!--next page button-->
	<% If UserLevelPermissions_list.Pager.NextButton.Enabled Then %>
	<td><a href="<%= UserLevelPermissions_list.PageUrl %>start=<%= UserLevelPermissions_list.Pager.NextButton.Start %>"><img src="aspximages/next.gif" alt="<%= Language.Phrase("PagerNext") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/nextdisab.gif" alt="<%= Language.Phrase("PagerNext") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--last page button-->
	<% If UserLevelPermissions_list.Pager.LastButton.Enabled Then %>
	<td><a href="<%= UserLevelPermissions_list.PageUrl %>start=<%= UserLevelPermissions_list.Pager.LastButton.Start %>"><img src="aspximages/last.gif" alt="<%= Language.Phrase("PagerLast") %>" width="16" height="16" border="0"></a></td>	
	<% Else %>
	<td><img src="aspximages/lastdisab.gif" alt="<%= Language.Phrase("PagerLast") %>" width="16" height="16" border="0"></td>
	<% End If %>
	<td><span class="aspnetmaker">&nbsp;<%= Language.Phrase("Of") %>&nbsp;<%= UserLevelPermissions_list.Pager.PageCount%></span></td>
	</tr></table>
	</td>	
	<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>
	<td>
	<span class="aspnetmaker"><%= Language.Phrase("Record") %>&nbsp;<%= UserLevelPermissions_list.Pager.FromIndex %>&nbsp;<%= Language.Phrase("To") %>&nbsp;<%= UserLevelPermissions_list.Pager.ToIndex %>&nbsp;<%= Language.Phrase("Of") %>&nbsp;<%= UserLevelPermissions_list.Pager.RecordCount %></span>
<% Else %>
	<% If Security.CanList Then %>
	<% If UserLevelPermissions_list.SearchWhere = "0=101" Then %>
	<span class="aspnetmaker"><%= Language.Phrase("EnterSearchCriteria") %></span>
	<% Else %>
	<span class="aspnetmaker"><%= Language.Phrase("NoRecord") %></span>
	<% End If %>
	<% Else %>
	<span class="aspnetmaker"><%= Language.Phrase("NoPermission") %></span>
	<% End If %>
<% End If %>
		</td>
<% If UserLevelPermissions_list.TotalRecs > 0 Then %>
		<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>
		<td><table border="0" cellspacing="0" cellpadding="0"><tr><td><%= Language.Phrase("RecordsPerPage") %>&nbsp;</td><td>
<input type="hidden" id="t" name="t" value="UserLevelPermissions" />
<select name="<%= EW_TABLE_REC_PER_PAGE %>" id="<%= EW_TABLE_REC_PER_PAGE %>" onchange="this.form.submit();" class="aspnetmaker">
<option value="20"<% If UserLevelPermissions_list.DisplayRecs = 20 Then %> selected="selected"<% End If %>>20</option>
<option value="50"<% If UserLevelPermissions_list.DisplayRecs = 50 Then %> selected="selected"<% End If %>>50</option>
<option value="100"<% If UserLevelPermissions_list.DisplayRecs = 100 Then %> selected="selected"<% End If %>>100</option>
</select></td></tr></table>
		</td>
<% End If %>
	</tr>
</table>
</form>
<% End If %>
<div class="aspnetmaker">
<% If Security.CanAdd Then %>
<a class="ewGridLink" href="<%= UserLevelPermissions_list.AddUrl %>"><%= Language.Phrase("AddLink") %></a>&nbsp;&nbsp;
<% End If %>
</div>
</div>
<% End If %>
<form name="fUserLevelPermissionslist" id="fUserLevelPermissionslist" class="ewForm" method="post">
<input type="hidden" name="t" id="t" value="UserLevelPermissions" />
<div id="gmp_UserLevelPermissions" class="ewGridMiddlePanel">
<% If UserLevelPermissions_list.TotalRecs > 0 Then %>
<table cellspacing="0" data-rowhighlightclass="ewTableHighlightRow" data-rowselectclass="ewTableSelectRow" data-roweditclass="ewTableEditRow" class="ewTable ewTableSeparate">
<%= UserLevelPermissions.TableCustomInnerHtml %>
<thead><!-- Table header -->
	<tr class="ewTableHeader">
<% UserLevelPermissions_list.RenderListOptions %>
<% ' Render list options
UserLevelPermissions_list.ListOptions.Render("header", "left")
%>
<% If UserLevelPermissions.UserLevelID.Visible Then ' UserLevelID %>
<% If UserLevelPermissions.SortUrl(UserLevelPermissions.UserLevelID) = "" Then %>
		<td><%= UserLevelPermissions.UserLevelID.FldCaption() %></td>
	<% Else %>
		<td><div class="ewPointer" onmousedown="ew_Sort(event,'<%= UserLevelPermissions.SortUrl(UserLevelPermissions.UserLevelID) %>',1);">
			<table cellspacing="0" class="ewTableHeaderBtn"><thead><tr><td><%= UserLevelPermissions.UserLevelID.FldCaption() %></td><td style="width: 10px;"><% If UserLevelPermissions.UserLevelID.Sort = "ASC" Then %><img src="aspximages/sortup.gif" width="10" height="9" border="0"><% ElseIf UserLevelPermissions.UserLevelID.Sort = "DESC" Then %><img src="aspximages/sortdown.gif" width="10" height="9" border="0"><% End If %></td></tr></thead></table>
		</div></td>
	<% End If %>
<% End If %>
<% If UserLevelPermissions.zTableName.Visible Then ' zTableName %>
<% If UserLevelPermissions.SortUrl(UserLevelPermissions.zTableName) = "" Then %>
		<td><%= UserLevelPermissions.zTableName.FldCaption() %></td>
	<% Else %>
		<td><div class="ewPointer" onmousedown="ew_Sort(event,'<%= UserLevelPermissions.SortUrl(UserLevelPermissions.zTableName) %>',1);">
			<table cellspacing="0" class="ewTableHeaderBtn"><thead><tr><td><%= UserLevelPermissions.zTableName.FldCaption() %></td><td style="width: 10px;"><% If UserLevelPermissions.zTableName.Sort = "ASC" Then %><img src="aspximages/sortup.gif" width="10" height="9" border="0"><% ElseIf UserLevelPermissions.zTableName.Sort = "DESC" Then %><img src="aspximages/sortdown.gif" width="10" height="9" border="0"><% End If %></td></tr></thead></table>
		</div></td>
	<% End If %>
<% End If %>
<% If UserLevelPermissions.Permission.Visible Then ' Permission %>
<% If UserLevelPermissions.SortUrl(UserLevelPermissions.Permission) = "" Then %>
		<td><%= UserLevelPermissions.Permission.FldCaption() %></td>
	<% Else %>
		<td><div class="ewPointer" onmousedown="ew_Sort(event,'<%= UserLevelPermissions.SortUrl(UserLevelPermissions.Permission) %>',1);">
			<table cellspacing="0" class="ewTableHeaderBtn"><thead><tr><td><%= UserLevelPermissions.Permission.FldCaption() %></td><td style="width: 10px;"><% If UserLevelPermissions.Permission.Sort = "ASC" Then %><img src="aspximages/sortup.gif" width="10" height="9" border="0"><% ElseIf UserLevelPermissions.Permission.Sort = "DESC" Then %><img src="aspximages/sortdown.gif" width="10" height="9" border="0"><% End If %></td></tr></thead></table>
		</div></td>
	<% End If %>
<% End If %>
<% ' Render list options
UserLevelPermissions_list.ListOptions.Render("header", "right")
%>
	</tr>
</thead>
<tbody><!-- Table body -->
<%
	If UserLevelPermissions.ExportAll AndAlso ew_NotEmpty(UserLevelPermissions.Export) Then
		UserLevelPermissions_list.StopRec = UserLevelPermissions_list.TotalRecs
	Else
		If UserLevelPermissions_list.TotalRecs > (UserLevelPermissions_list.StartRec + UserLevelPermissions_list.DisplayRecs - 1) Then
			UserLevelPermissions_list.StopRec = UserLevelPermissions_list.StartRec + UserLevelPermissions_list.DisplayRecs - 1
		Else
			UserLevelPermissions_list.StopRec = UserLevelPermissions_list.TotalRecs
		End If		
	End If
	Dim bEof As Boolean
	Dim i As Integer

	' Move to first record
	If UserLevelPermissions_list.Recordset IsNot Nothing AndAlso UserLevelPermissions_list.Recordset.HasRows Then
		For i = 1 To UserLevelPermissions_list.StartRec - 1
			If UserLevelPermissions_list.Recordset.Read Then
				UserLevelPermissions_list.RecCnt += 1
			End If
		Next
	ElseIf Not UserLevelPermissions.AllowAddDeleteRow AndAlso UserLevelPermissions_list.StopRec = 0 Then
		UserLevelPermissions_list.StopRec = UserLevelPermissions.GridAddRowCount
	End If

	' Initialize aggregate
	UserLevelPermissions.RowType = EW_ROWTYPE_AGGREGATEINIT
	UserLevelPermissions.ResetAttrs()
	UserLevelPermissions_list.RenderRow()
	UserLevelPermissions_list.RowCnt = 0
	bEof = False
	Do While UserLevelPermissions_list.RecCnt < UserLevelPermissions_list.StopRec
		If UserLevelPermissions.CurrentAction <> "gridadd" AndAlso Not bEof Then
			bEof = Not UserLevelPermissions_list.Recordset.Read
		End If
		UserLevelPermissions_list.RecCnt += 1
		If UserLevelPermissions_list.RecCnt < UserLevelPermissions_list.StartRec Then Continue Do
		UserLevelPermissions_list.RowCnt += 1
		UserLevelPermissions_list.KeyCount = ew_ConvertToInt(UserLevelPermissions_list.RowIndex)
		UserLevelPermissions.ResetAttrs()
		UserLevelPermissions.CssClass = ""
		If UserLevelPermissions.CurrentAction <> "gridadd" Then
			UserLevelPermissions_list.LoadRowValues(UserLevelPermissions_list.Recordset) ' Load row values
		End If

		' Render row
		UserLevelPermissions.RowType = EW_ROWTYPE_VIEW ' view list row
		ew_SetAttr(UserLevelPermissions.RowAttrs, New String(,) {{"onmouseover", "ew_MouseOver(event, this);"}, {"onmouseout", "ew_MouseOut(event, this);"}, {"onclick", "ew_Click(event, this);"}})

		' Render row
		UserLevelPermissions_list.RenderRow()

		' Render list options
		UserLevelPermissions_list.RenderListOptions()
%>
	<tr<%= UserLevelPermissions.RowAttributes %>>
<% ' Render list options
UserLevelPermissions_list.ListOptions.Render("body", "left")
%>
	<% If UserLevelPermissions.UserLevelID.Visible Then ' UserLevelID %>
		<td<%= UserLevelPermissions.UserLevelID.CellAttributes %>>
<div<%= UserLevelPermissions.UserLevelID.ViewAttributes %>><%= UserLevelPermissions.UserLevelID.ListViewValue %></div>
<a name="<%= UserLevelPermissions_list.PageObjName & "_row_" & UserLevelPermissions_list.RowCnt %>" id="<%= UserLevelPermissions_list.PageObjName & "_row_" & UserLevelPermissions_list.RowCnt %>"></a></td>
	<% End If %>
	<% If UserLevelPermissions.zTableName.Visible Then ' zTableName %>
		<td<%= UserLevelPermissions.zTableName.CellAttributes %>>
<div<%= UserLevelPermissions.zTableName.ViewAttributes %>><%= UserLevelPermissions.zTableName.ListViewValue %></div>
</td>
	<% End If %>
	<% If UserLevelPermissions.Permission.Visible Then ' Permission %>
		<td<%= UserLevelPermissions.Permission.CellAttributes %>>
<div<%= UserLevelPermissions.Permission.ViewAttributes %>><%= UserLevelPermissions.Permission.ListViewValue %></div>
</td>
	<% End If %>
<% ' Render list options
UserLevelPermissions_list.ListOptions.Render("body", "right")
%>
	</tr>
<%
	Loop
%>
</tbody>
</table>
<% End If %>
</div>
</form>
<% ' Close recordset
	If UserLevelPermissions_list.Recordset IsNot Nothing Then
		UserLevelPermissions_list.Recordset.Close()
		UserLevelPermissions_list.Recordset.Dispose()
	End If
%>
<% If UserLevelPermissions_list.TotalRecs > 0 Then %>
<% If ew_Empty(UserLevelPermissions.Export) Then %>
<div class="ewGridLowerPanel">
<% If UserLevelPermissions.CurrentAction <> "gridadd" AndAlso UserLevelPermissions.CurrentAction <> "gridedit" Then%>
<form name="ewpagerform" id="ewpagerform" class="ewForm">
<table border="0" cellspacing="0" cellpadding="0" class="ewPager">
	<tr>
		<td>
<% If UserLevelPermissions_list.Pager Is Nothing Then UserLevelPermissions_list.Pager = New cPrevNextPager(UserLevelPermissions_list.StartRec, UserLevelPermissions_list.DisplayRecs, UserLevelPermissions_list.TotalRecs) %>
<% If UserLevelPermissions_list.Pager.RecordCount > 0 Then %>
	<table border="0" cellspacing="0" cellpadding="0"><tr><td><span class="aspnetmaker"><%= Language.Phrase("Page") %>&nbsp;</span></td>
<!--first page button-->
	<% If UserLevelPermissions_list.Pager.FirstButton.Enabled Then %>
	<td><a href="<%= UserLevelPermissions_list.PageUrl %>start=<%= UserLevelPermissions_list.Pager.FirstButton.Start %>"><img src="aspximages/first.gif" alt="<%= Language.Phrase("PagerFirst") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/firstdisab.gif" alt="<%= Language.Phrase("PagerFirst") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--previous page button-->
	<% If UserLevelPermissions_list.Pager.PrevButton.Enabled Then %>
	<td><a href="<%= UserLevelPermissions_list.PageUrl %>start=<%= UserLevelPermissions_list.Pager.PrevButton.Start %>"><img src="aspximages/prev.gif" alt="<%= Language.Phrase("PagerPrevious") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/prevdisab.gif" alt="<%= Language.Phrase("PagerPrevious") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--current page number-->
	<td><input type="text" name="<%= EW_TABLE_PAGE_NO %>" id="<%= EW_TABLE_PAGE_NO %>" value="<%= UserLevelPermissions_list.Pager.CurrentPage %>" size="4" /></td>
<!--next page button-->
	<% If UserLevelPermissions_list.Pager.NextButton.Enabled Then %>
	<td><a href="<%= UserLevelPermissions_list.PageUrl %>start=<%= UserLevelPermissions_list.Pager.NextButton.Start %>"><img src="aspximages/next.gif" alt="<%= Language.Phrase("PagerNext") %>" width="16" height="16" border="0"></a></td>
	<% Else %>
	<td><img src="aspximages/nextdisab.gif" alt="<%= Language.Phrase("PagerNext") %>" width="16" height="16" border="0"></td>
	<% End If %>
<!--last page button-->
	<% If UserLevelPermissions_list.Pager.LastButton.Enabled Then %>
	<td><a href="<%= UserLevelPermissions_list.PageUrl %>start=<%= UserLevelPermissions_list.Pager.LastButton.Start %>"><img src="aspximages/last.gif" alt="<%= Language.Phrase("PagerLast") %>" width="16" height="16" border="0"></a></td>	
	<% Else %>
	<td><img src="aspximages/lastdisab.gif" alt="<%= Language.Phrase("PagerLast") %>" width="16" height="16" border="0"></td>
	<% End If %>
	<td><span class="aspnetmaker">&nbsp;<%= Language.Phrase("Of") %>&nbsp;<%= UserLevelPermissions_list.Pager.PageCount%></span></td>
	</tr></table>
	</td>	
	<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>
	<td>
	<span class="aspnetmaker"><%= Language.Phrase("Record") %>&nbsp;<%= UserLevelPermissions_list.Pager.FromIndex %>&nbsp;<%= Language.Phrase("To") %>&nbsp;<%= UserLevelPermissions_list.Pager.ToIndex %>&nbsp;<%= Language.Phrase("Of") %>&nbsp;<%= UserLevelPermissions_list.Pager.RecordCount %></span>
<% Else %>
	<% If Security.CanList Then %>
	<% If UserLevelPermissions_list.SearchWhere = "0=101" Then %>
	<span class="aspnetmaker"><%= Language.Phrase("EnterSearchCriteria") %></span>
	<% Else %>
	<span class="aspnetmaker"><%= Language.Phrase("NoRecord") %></span>
	<% End If %>
	<% Else %>
	<span class="aspnetmaker"><%= Language.Phrase("NoPermission") %></span>
	<% End If %>
<% End If %>
		</td>
<% If UserLevelPermissions_list.TotalRecs > 0 Then %>
		<td>&nbsp;&nbsp;&nbsp;&nbsp;</td>
		<td><table border="0" cellspacing="0" cellpadding="0"><tr><td><%= Language.Phrase("RecordsPerPage") %>&nbsp;</td><td>
<input type="hidden" id="t" name="t" value="UserLevelPermissions" />
<select name="<%= EW_TABLE_REC_PER_PAGE %>" id="<%= EW_TABLE_REC_PER_PAGE %>" onchange="this.form.submit();" class="aspnetmaker">
<option value="20"<% If UserLevelPermissions_list.DisplayRecs = 20 Then %> selected="selected"<% End If %>>20</option>
<option value="50"<% If UserLevelPermissions_list.DisplayRecs = 50 Then %> selected="selected"<% End If %>>50</option>
<option value="100"<% If UserLevelPermissions_list.DisplayRecs = 100 Then %> selected="selected"<% End If %>>100</option>
</select></td></tr></table>
		</td>
<% End If %>
	</tr>
</table>
</form>
<% End If %>
<div class="aspnetmaker">
<% If Security.CanAdd Then %>
<a class="ewGridLink" href="<%= UserLevelPermissions_list.AddUrl %>"><%= Language.Phrase("AddLink") %></a>&nbsp;&nbsp;
<% End If %>
</div>
</div>
<% End If %>
<% End If %>
</td></tr></table>
<%
UserLevelPermissions_list.ShowPageFooter()
If ew_Empty(UserLevelPermissions.Export) Then
%>
<script language="JavaScript" type="text/javascript">
<!--
// Write your table-specific startup script here
// document.write("page loaded");
//-->
</script>
<% End If %>
</asp:Content>
