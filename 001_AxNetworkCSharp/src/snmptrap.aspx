<%@ Page Language="C#" MasterPageFile="~/Layout.master" AutoEventWireup="true" CodeBehind="snmptrap.aspx.cs" Inherits="AxNetworkCSharp.snmptrap" Title="SNMP trap" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>SNMP trap</h2>
<form id="Form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="RemoteAgent" runat="server" Text="Agent (port)" /></td><td><asp:TextBox ID="ctlAgent" runat="server" Columns="40" /> <asp:TextBox ID="ctlPort" runat="server" Columns="6" /></td></tr>
<tr><td><asp:Label ID="Community" runat="server" Text="Community" /></td><td><asp:TextBox ID="ctlCommunity" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="Protocol" runat="server" Text="Protocol" /></td><td><asp:DropDownList ID="ctlProtocol" runat="server" /></td></tr>
<tr><td><asp:Label ID="SendOIDObjectID" runat="server" Text="Object ID (OID)" /></td><td><asp:TextBox ID="ctlOID" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="SendDataType" runat="server" Text="Data type" /></td><td><asp:DropDownList ID="ctlDataType" runat="server" /></td></tr>
<tr><td><asp:Label ID="SendDataValue" runat="server" Text="Value" /></td><td><asp:TextBox ID="ctlDataValue" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlGet" runat="server" Text="Get" OnClick="ctlGet_Click" /></td></tr>
<tr><td><asp:Label ID="Result" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
