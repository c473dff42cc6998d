<%@ Control Language="vb" AutoEventWireup="true" CodeBehind="ewmenu.ascx.vb" Inherits="ewmenu" %>
<div class="ewMenu">
<% For i As Integer = 0 To Items.GetUpperBound(0) %><a href="<%= Items(i, 1) %>"><%= Items(i, 0) %></a>&nbsp;&nbsp;<% Next %>
</div>
