<%@ Page Language="C#" MasterPageFile="~/Layout.master" AutoEventWireup="true" CodeBehind="ftp.aspx.cs" Inherits="AxNetworkCSharp.ftp" Title="FTP" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>FTP</h2>
<form id="Form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="FTPServer" runat="server" Text="FTP server (port)" /></td><td><asp:TextBox ID="ctlFtpServer" runat="server" Columns="40" /> <asp:TextBox ID="ctlPort" runat="server" Columns="6" /> <asp:CheckBox ID="ctlPASV" runat="server" Text="Passive mode" /></td></tr>
<tr><td><asp:Label ID="FTPAccount" runat="server" Text="Account" /></td><td><asp:TextBox ID="ctlFtpAccount" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="FTPPassword" runat="server" Text="Password" /></td><td><asp:TextBox ID="ctlFtpPassword" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="ChangeDirectory" runat="server" Text="Change to directory" /></td><td><asp:TextBox ID="ctlDirectory" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlSubmit" runat="server" Text="Submit" OnClick="ctlSubmit_Click" /></td></tr>
<tr><td><asp:Label ID="Result" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
<tr><td><asp:Label ID="Responselbl" runat="server" Text="Response" /></td><td><asp:TextBox ID="ctlResponse" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
