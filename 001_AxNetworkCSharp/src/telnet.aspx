<%@ Page Language="C#" MasterPageFile="~/Layout.master" AutoEventWireup="true" CodeBehind="telnet.aspx.cs" Inherits="AxNetworkCSharp.telnet" Title="Telnet" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>Telnet</h2>
<form id="Form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="Host" runat="server" Text="Host" /></td><td><asp:TextBox ID="ctlHost" runat="server" Columns="40" /> <asp:TextBox ID="ctlPort" runat="server" Columns="6" /></td></tr>
<tr><td><asp:Label ID="Command" runat="server" Text="Command" /></td><td><asp:TextBox ID="ctlCommand" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlConnect" runat="server" Text="Connect" OnClick="ctlConnect_Click" /></td></tr>
<tr><td><asp:Label ID="Resultcode" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
<tr><td><asp:Label ID="Received" runat="server" Text="Received" /></td><td><asp:TextBox ID="ctlReceived" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
