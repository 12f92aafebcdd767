<%@ Page Language="C#" MasterPageFile="~/Layout.master" AutoEventWireup="true" CodeBehind="ssh.aspx.cs" Inherits="AxNetworkCSharp.ssh" Title="SSH" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>SSH</h2>
<form id="form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="RemoteHost" runat="server" Text="Host (port)" /></td><td><asp:TextBox ID="ctlHost" runat="server" Columns="40" /> <asp:TextBox ID="ctlPort" runat="server" Columns="6" /></td></tr>
<tr><td><asp:Label ID="Userlbl" runat="server" Text="User" /></td><td><asp:TextBox ID="ctlUser" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="Password" runat="server" Text="Password" /></td><td><asp:TextBox ID="ctlPassword" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="PrivateKeyFile" runat="server" Text="Private key file (optional)" /></td><td><asp:TextBox ID="ctlPrivateKeyFile" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="Label1" runat="server" Text="Connect timeout (ms)" /></td><td><asp:TextBox ID="ctlConnectTimeout" runat="server" Columns="6" /></td></tr>
<tr><td><asp:Label ID="Runthiscommand" runat="server" Text="Command" /></td><td><asp:TextBox ID="ctlCommand" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="CommandTimeout" runat="server" Text="Command timeout (ms)" /></td><td><asp:TextBox ID="ctlCommandTimeout" runat="server" Columns="6" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlRun" runat="server" Text="Run" OnClick="ctlRun_Click" /></td></tr>
<tr><td><asp:Label ID="Resultcode" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
<tr><td><asp:Label ID="StdOut" runat="server" Text="Standard output" /></td><td><asp:TextBox ID="ctlStdOut" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /></td></tr>
<tr><td><asp:Label ID="StdErr" runat="server" Text="Standard error" /></td><td><asp:TextBox ID="ctlStdErr" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
