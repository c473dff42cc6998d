<%@ Control Language="vb" AutoEventWireup="false" Inherits="CompanyBranchmaster" %>
<%-- The branch header is drawn by the Render method of CompanyBranchmaster (CompanyBranchmaster.ascx.vb). --%>
