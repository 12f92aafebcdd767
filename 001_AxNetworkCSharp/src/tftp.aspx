<%@ Page Language="C#" MasterPageFile="~/Layout.master" AutoEventWireup="true" CodeBehind="tftp.aspx.cs" Inherits="AxNetworkCSharp.tftp" Title="TFTP" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>TFTP</h2>
<form id="form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="RemoteHost" runat="server" Text="Host (port)" /></td><td><asp:TextBox ID="ctlHost" runat="server" Columns="40" /> <asp:TextBox ID="ctlPort" runat="server" Columns="6" /></td></tr>
<tr><td><asp:Label ID="RemoteFileTFTP" runat="server" Text="Remote file" /></td><td><asp:TextBox ID="ctlRemoteFile" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="LocalFileWindows" runat="server" Text="Local file" /></td><td><asp:TextBox ID="ctlLocalFile" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlGET" runat="server" Text="GET" OnClick="ctlGET_Click" /> <asp:Button ID="ctlPUT" runat="server" Text="PUT" OnClick="ctlPUT_Click" /></td></tr>
<tr><td><asp:Label ID="Resultcode" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
