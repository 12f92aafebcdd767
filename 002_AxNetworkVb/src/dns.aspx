<%@ Page Language="VB" MasterPageFile="~/layout.Master" AutoEventWireup="false" CodeBehind="dns.aspx.vb" Inherits="AxNetworkVb.dns" Title="DNS lookup" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>DNS lookup</h2>
<form id="Form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="DNSServer" runat="server" Text="DNS server" /></td><td><asp:TextBox ID="ctlDnsServer" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="Label6" runat="server" Text="Host or domain" /></td><td><asp:TextBox ID="ctlHost" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlLookup" runat="server" Text="Lookup" /></td></tr>
<tr><td><asp:Label ID="Resultlbl" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
<tr><td><asp:Label ID="Results" runat="server" Text="Records" /></td><td><asp:TextBox ID="ctlQueryResults" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
