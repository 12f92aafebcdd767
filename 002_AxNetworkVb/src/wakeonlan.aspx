<%@ Page Language="VB" MasterPageFile="~/layout.Master" AutoEventWireup="false" CodeBehind="wakeonlan.aspx.vb" Inherits="AxNetworkVb.wakeonlan" Title="Wake-on-LAN" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>Wake-on-LAN</h2>
<form id="Form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="MACAddress" runat="server" Text="MAC address" /></td><td><asp:TextBox ID="ctlMacAddress" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlWakeup" runat="server" Text="Wake up" /></td></tr>
<tr><td><asp:Label ID="Result" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
