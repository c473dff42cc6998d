<%@ Page Language="vb" AutoEventWireup="true" CodeBehind="Agentsadd.aspx.vb" CodePage="65001" Inherits="Agentsadd" MasterPageFile="masterpage.master" %>
<asp:Content ID="Content" ContentPlaceHolderID="Content" Runat="Server">
<script type="text/javascript">
<!--
var Agents_add = new ew_Form("Agents_add");

// Validate form
Agents_add.Validate = function(fobj) {
	if (!this.ValidateRequired)
		return true; // ignore validation
	var infix = "";
	var elm, aelm, felm;
		elm = fobj.elements["x" + infix + "_AgentName_Unused"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Agents.AgentName_Unused.FldCaption) %>");
		elm = fobj.elements["x" + infix + "_CountryID"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Agents.CountryID.FldCaption) %>");

	// Call Form Custom Validate event
	if (!this.Form_CustomValidate(fobj))
		return false;
	return true;
}

// Form_CustomValidate event
Agents_add.Form_CustomValidate =
 function(fobj) { // DO NOT CHANGE THIS LINE!

 	// Your custom validation code here, return false if invalid. 
 	return true;
 }

// Use JavaScript validation or not
<% If EW_CLIENT_VALIDATE Then %>
Agents_add.ValidateRequired = true; // uses JavaScript validation
<% Else %>
Agents_add.ValidateRequired = false; // no JavaScript validation
<% End If %>
//-->
</script>
<p><%=Language.Phrase("Add")%>&nbsp;<%=Language.Phrase("TblTypeVIEW")%><%=Agents.TableCaption%></p>
<p class="aspnetmaker"><a href="<%=Agents.ReturnUrl%>"><%=Language.Phrase("GoBack")%></a></p>
<%
Agents_add.ShowPageHeader()
Agents_add.ShowMessage()
%>
<form name="Agents_add" id="Agents_add" method="post" onsubmit="return Agents_add.Validate(this);">
<input type="hidden" name="a_add" id="a_add" value="A">
<div class="ewTable" style="width: 100% ">
<table class="ewTable">
<!-- Table header -->
<% If Agents.AgentName_Unused.Visible Then %>
	<tr id="r_AgentName_Unused"<%=Agents.RowAttributes%>>
		<td class="ewTableHeader"><%=Agents.AgentName_Unused.FldCaption%><%=Language.Phrase("FieldRequiredIndicator")%></td>
		<td<%=Agents.AgentName_Unused.CellAttributes%>><span id="el_AgentName_Unused">
<input type="text" name="x_AgentName_Unused" id="x_AgentName_Unused" size="30" maxlength="500" value="<%=Agents.AgentName_Unused.EditValue%>"<%=Agents.AgentName_Unused.EditAttributes%> />
</span><%=Agents.AgentName_Unused.CustomMsg%></td>
	</tr>
<% End If %><% If Agents.CountryID.Visible Then %>
	<tr id="r_CountryID"<%=Agents.RowAttributes%>>
		<td class="ewTableHeader"><%=Agents.CountryID.FldCaption%><%=Language.Phrase("FieldRequiredIndicator")%></td>
		<td<%=Agents.CountryID.CellAttributes%>><span id="el_CountryID">
<select id="x_CountryID" name="x_CountryID"<%=Agents.CountryID.EditAttributes%>>
<%
	emptywrk = True
	If ew_IsArrayList(Agents.CountryID.EditValue) Then
		alwrk = Agents.CountryID.EditValue
		For rowcntwrk As Integer = 0 To alwrk.Count - 1
			odwrk = alwrk(rowcntwrk)
			If ew_SameStr(odwrk(0), Agents.CountryID.CurrentValue) Then
				selwrk = " selected=""selected"""
				emptywrk = False
			Else
				selwrk = ""
			End If
%>
<option value="<%=ew_HtmlEncode(odwrk(0))%>"<%=selwrk%>>
<%=odwrk(1)%>
</option>
<%
		Next
	End If
%>
</select>
</span><%=Agents.CountryID.CustomMsg%></td>
	</tr>
<% End If %><% If Agents.Phone.Visible Then %>
	<tr id="r_Phone"<%=Agents.RowAttributes%>>
		<td class="ewTableHeader"><%=Agents.Phone.FldCaption%></td>
		<td<%=Agents.Phone.CellAttributes%>><span id="el_Phone">
<input type="text" name="x_Phone" id="x_Phone" size="30" maxlength="150" value="<%=Agents.Phone.EditValue%>"<%=Agents.Phone.EditAttributes%> />
</span><%=Agents.Phone.CustomMsg%></td>
	</tr>
<% End If %><% If Agents.Fax.Visible Then %>
	<tr id="r_Fax"<%=Agents.RowAttributes%>>
		<td class="ewTableHeader"><%=Agents.Fax.FldCaption%></td>
		<td<%=Agents.Fax.CellAttributes%>><span id="el_Fax">
<input type="text" name="x_Fax" id="x_Fax" size="30" maxlength="150" value="<%=Agents.Fax.EditValue%>"<%=Agents.Fax.EditAttributes%> />
</span><%=Agents.Fax.CustomMsg%></td>
	</tr>
<% End If %><% If Agents.zEmail.Visible Then %>
	<tr id="r_zEmail"<%=Agents.RowAttributes%>>
		<td class="ewTableHeader"><%=Agents.zEmail.FldCaption%></td>
		<td<%=Agents.zEmail.CellAttributes%>><span id="el_zEmail">
<input type="text" name="x_zEmail" id="x_zEmail" size="30" maxlength="50" value="<%=Agents.zEmail.EditValue%>"<%=Agents.zEmail.EditAttributes%> />
</span><%=Agents.zEmail.CustomMsg%></td>
	</tr>
<% End If %><% If Agents.WebSite.Visible Then %>
	<tr id="r_WebSite"<%=Agents.RowAttributes%>>
		<td class="ewTableHeader"><%=Agents.WebSite.FldCaption%></td>
		<td<%=Agents.WebSite.CellAttributes%>><span id="el_WebSite">
<input type="text" name="x_WebSite" id="x_WebSite" size="30" maxlength="100" value="<%=Agents.WebSite.EditValue%>"<%=Agents.WebSite.EditAttributes%> />
</span><%=Agents.WebSite.CustomMsg%></td>
	</tr>
<% End If %><% If Agents.HotLine.Visible Then %>
	<tr id="r_HotLine"<%=Agents.RowAttributes%>>
		<td class="ewTableHeader"><%=Agents.HotLine.FldCaption%></td>
		<td<%=Agents.HotLine.CellAttributes%>><span id="el_HotLine">
<input type="text" name="x_HotLine" id="x_HotLine" size="30" maxlength="10" value="<%=Agents.HotLine.EditValue%>"<%=Agents.HotLine.EditAttributes%> />
</span><%=Agents.HotLine.CustomMsg%></td>
	</tr>
<% End If %><% If Agents.SenderEmail.Visible Then %>
	<tr id="r_SenderEmail"<%=Agents.RowAttributes%>>
		<td class="ewTableHeader"><%=Agents.SenderEmail.FldCaption%></td>
		<td<%=Agents.SenderEmail.CellAttributes%>><span id="el_SenderEmail">
<input type="text" name="x_SenderEmail" id="x_SenderEmail" size="30" maxlength="50" value="<%=Agents.SenderEmail.EditValue%>"<%=Agents.SenderEmail.EditAttributes%> />
</span><%=Agents.SenderEmail.CustomMsg%></td>
	</tr>
<% End If %><% If Agents.SenderName.Visible Then %>
	<tr id="r_SenderName"<%=Agents.RowAttributes%>>
		<td class="ewTableHeader"><%=Agents.SenderName.FldCaption%></td>
		<td<%=Agents.SenderName.CellAttributes%>><span id="el_SenderName">
<input type="text" name="x_SenderName" id="x_SenderName" size="30" maxlength="50" value="<%=Agents.SenderName.EditValue%>"<%=Agents.SenderName.EditAttributes%> />
</span><%=Agents.SenderName.CustomMsg%></td>
	</tr>
<% End If %><% If Agents.BCC.Visible Then %>
	<tr id="r_BCC"<%=Agents.RowAttributes%>>
		<td class="ewTableHeader"><%=Agents.BCC.FldCaption%></td>
		<td<%=Agents.BCC.CellAttributes%>><span id="el_BCC">
<input type="text" name="x_BCC" id="x_BCC" size="30" maxlength="500" value="<%=Agents.BCC.EditValue%>"<%=Agents.BCC.EditAttributes%> />
</span><%=Agents.BCC.CustomMsg%></td>
	</tr>
<% End If %><% If Agents.GoogleMap.Visible Then %>
	<tr id="r_GoogleMap"<%=Agents.RowAttributes%>>
		<td class="ewTableHeader"><%=Agents.GoogleMap.FldCaption%></td>
		<td<%=Agents.GoogleMap.CellAttributes%>><span id="el_GoogleMap">
<textarea name="x_GoogleMap" id="x_GoogleMap" cols="30" rows="5"<%=Agents.GoogleMap.EditAttributes%>><%=Agents.GoogleMap.EditValue%></textarea>
</span><%=Agents.GoogleMap.CustomMsg%></td>
	</tr>
<% End If %><% If Agents.Show.Visible Then %>
	<tr id="r_Show"<%=Agents.RowAttributes%>>
		<td class="ewTableHeader"><%=Agents.Show.FldCaption%></td>
		<td<%=Agents.Show.CellAttributes%>><span id="el_Show">
<% 
		If ew_SameStr(Agents.Show.CurrentValue, "1") Then
			selwrk = " checked=""checked"""
		Else
			selwrk = ""
		End If
%>
<input type="checkbox" name="x_Show" id="x_Show" value="1"<%=selwrk%><%=Agents.Show.EditAttributes%> />
</span><%=Agents.Show.CustomMsg%></td>
	</tr>
<% End If %>
</table>
</div>
</td></tr></table>
<p />
<input type="submit" name="btnAction" id="btnAction" value="<%=ew_BtnCaption(Language.Phrase("AddBtn"))%>" />
</form>
<% Agents_add.ShowPageFooter()%>
<script language="JavaScript" type="text/javascript">
<!--
// Write your table-specific startup script here
// document.write("page loaded");
//-->
</script>
</asp:Content>
