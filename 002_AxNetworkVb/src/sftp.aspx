<%@ Page Language="VB" MasterPageFile="~/layout.Master" AutoEventWireup="false" CodeBehind="sftp.aspx.vb" Inherits="AxNetworkVb.SftpPage" Title="SFTP" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>SFTP</h2>
<form id="form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="RemoteHost" runat="server" Text="Host (port)" /></td><td><asp:TextBox ID="ctlHost" runat="server" Columns="40" /> <asp:TextBox ID="ctlPort" runat="server" Columns="6" /></td></tr>
<tr><td><asp:Label ID="Userlbl" runat="server" Text="User" /></td><td><asp:TextBox ID="ctlUser" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="Password" runat="server" Text="Password" /></td><td><asp:TextBox ID="ctlPassword" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="RemoteFileLinux" runat="server" Text="Remote file" /></td><td><asp:TextBox ID="ctlRemoteFile" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="LocalFileWindows" runat="server" Text="Local file" /></td><td><asp:TextBox ID="ctlLocalFile" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlCopy" runat="server" Text="Copy to local" /></td></tr>
<tr><td><asp:Label ID="Result" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
