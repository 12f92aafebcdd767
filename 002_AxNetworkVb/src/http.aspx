<%@ Page Language="VB" MasterPageFile="~/layout.Master" AutoEventWireup="false" CodeBehind="http.aspx.vb" Inherits="AxNetworkVb.HttpPage" Title="HTTP GET" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>HTTP GET</h2>
<form id="form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="WebSite" runat="server" Text="URL" /></td><td><asp:TextBox ID="ctlWebSite" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="FTPServer" runat="server" Text="Account (optional)" /></td><td><asp:TextBox ID="ctlWebAccount" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="Label8" runat="server" Text="Password (optional)" /></td><td><asp:TextBox ID="ctlWebPassword" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlSubmit" runat="server" Text="Submit" /></td></tr>
<tr><td><asp:Label ID="Result" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
<tr><td><asp:Label ID="StatusCode" runat="server" Text="Status code" /></td><td><asp:TextBox ID="ctlStatusCode" runat="server" Columns="6" /></td></tr>
<tr><td><asp:Label ID="Responselbl" runat="server" Text="Response" /></td><td><asp:TextBox ID="ctlResponse" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
