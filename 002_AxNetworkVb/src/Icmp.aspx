<%@ Page Language="VB" MasterPageFile="~/layout.Master" AutoEventWireup="false" CodeBehind="Icmp.aspx.vb" Inherits="AxNetworkVb.icmp" Title="Ping (ICMP)" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>Ping (ICMP)</h2>
<form id="Form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="Host" runat="server" Text="Host" /></td><td><asp:TextBox ID="ctlHost" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="Timeout" runat="server" Text="Timeout (ms)" /></td><td><asp:TextBox ID="ctlTimeout" runat="server" Columns="6" /></td></tr>
<tr><td><asp:Label ID="TTL" runat="server" Text="TTL" /></td><td><asp:TextBox ID="ctlTtl" runat="server" Columns="6" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlPing" runat="server" Text="Ping" /></td></tr>
<tr><td><asp:Label ID="Result" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
<tr><td><asp:Label ID="Reply" runat="server" Text="Reply" /></td><td><asp:TextBox ID="ctlReply" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
