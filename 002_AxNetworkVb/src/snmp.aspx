<%@ Page Language="VB" MasterPageFile="~/layout.Master" AutoEventWireup="false" CodeBehind="snmp.aspx.vb" Inherits="AxNetworkVb.SnmpPage" Title="SNMP" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>SNMP</h2>
<form id="Form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="RemoteAgent" runat="server" Text="Agent (port)" /></td><td><asp:TextBox ID="ctlAgent" runat="server" Columns="40" /> <asp:TextBox ID="ctlPort" runat="server" Columns="6" /></td></tr>
<tr><td><asp:Label ID="Community" runat="server" Text="Community" /></td><td><asp:TextBox ID="ctlCommunity" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="Protocol" runat="server" Text="Protocol" /></td><td><asp:DropDownList ID="ctlProtocol" runat="server" /></td></tr>
<tr><td><asp:Label ID="OIDObjectID" runat="server" Text="Object ID (OID)" /></td><td><asp:TextBox ID="ObjectIdBox" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlGet" runat="server" Text="Get" /> <asp:Button ID="ctlGetNext" runat="server" Text="Get next" /></td></tr>
<tr><td><asp:Label ID="Result" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
<tr><td><asp:Label ID="DataType" runat="server" Text="Data type" /></td><td><asp:TextBox ID="ctlDataType" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="DataValue" runat="server" Text="Value" /></td><td><asp:TextBox ID="ctlDataValue" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="NewDataValue" runat="server" Text="New value" /></td><td><asp:TextBox ID="ctlNewDataValue" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlSet" runat="server" Text="Set" /></td></tr>
</table>
</form>
</asp:Content>
