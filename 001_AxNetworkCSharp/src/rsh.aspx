<%@ Page Language="C#" MasterPageFile="~/Layout.master" AutoEventWireup="true" CodeBehind="rsh.aspx.cs" Inherits="AxNetworkCSharp.rsh" Title="Remote shell (rsh)" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>Remote shell (rsh)</h2>
<form id="Form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="RemoteHost" runat="server" Text="Host (port)" /></td><td><asp:TextBox ID="ctlHost" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="Runthiscommand" runat="server" Text="Command" /></td><td><asp:TextBox ID="ctlCommand" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="Commandtimeout" runat="server" Text="Command timeout (ms)" /></td><td><asp:TextBox ID="ctlTimeout" runat="server" Columns="6" /></td></tr>
<tr><td><asp:Label ID="Userlbl" runat="server" Text="User" /></td><td><asp:TextBox ID="ctlUser" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlLookup" runat="server" Text="Lookup" OnClick="ctlLookup_Click" /></td></tr>
<tr><td><asp:Label ID="Resultcode" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
<tr><td><asp:Label ID="StdOut" runat="server" Text="Standard output" /></td><td><asp:TextBox ID="ctlStdOut" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /></td></tr>
<tr><td><asp:Label ID="StdErr" runat="server" Text="Standard error" /></td><td><asp:TextBox ID="ctlStdErr" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
