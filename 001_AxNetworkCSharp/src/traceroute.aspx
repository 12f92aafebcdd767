<%@ Page Language="C#" MasterPageFile="~/Layout.master" AutoEventWireup="true" CodeBehind="traceroute.aspx.cs" Inherits="AxNetworkCSharp.traceroute" Title="Trace route" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>Trace route</h2>
<form id="Form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="host" runat="server" Text="Host" /></td><td><asp:TextBox ID="ctlHost" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="maxhops" runat="server" Text="Maximum hops" /></td><td><asp:TextBox ID="ctlMaxHops" runat="server" Columns="6" /> <asp:CheckBox ID="ctlResolveHostname" runat="server" Text="Resolve host names" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlTraceRoute" runat="server" Text="Trace route" OnClick="ctlTraceRoute_Click" /></td></tr>
<tr><td><asp:Label ID="Result" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
<tr><td><asp:Label ID="Label1" runat="server" Text="Route" /></td><td><asp:TextBox ID="ctlRoute" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
