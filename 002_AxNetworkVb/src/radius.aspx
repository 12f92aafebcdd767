<%@ Page ValidateRequest="false" Language="VB" MasterPageFile="~/layout.Master" AutoEventWireup="false" CodeBehind="radius.aspx.vb" Inherits="AxNetworkVb.radius" Title="RADIUS" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>RADIUS</h2>
<form id="Form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="host" runat="server" Text="Host" /></td><td><asp:TextBox ID="ctlHost" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="userLabel" runat="server" Text="User" /></td><td><asp:TextBox ID="ctlUser" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="password" runat="server" Text="Password" /></td><td><asp:TextBox ID="ctlPassword" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="secret" runat="server" Text="Shared secret" /></td><td><asp:TextBox ID="ctlSecret" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlCheckAccess" runat="server" Text="Check access" /></td></tr>
<tr><td><asp:Label ID="Result" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
