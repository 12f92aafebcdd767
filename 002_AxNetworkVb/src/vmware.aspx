<%@ Page Language="VB" MasterPageFile="~/layout.Master" AutoEventWireup="false" CodeBehind="vmware.aspx.vb" Inherits="AxNetworkVb.vmware" Title="VMware ESXi" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>VMware ESXi</h2>
<form id="Form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="ESXiHost" runat="server" Text="ESXi host" /></td><td><asp:TextBox ID="ctlHost" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="ESXiUsername" runat="server" Text="User" /></td><td><asp:TextBox ID="ctlUsername" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="ESXiPassword" runat="server" Text="Password" /></td><td><asp:TextBox ID="ctlPassword" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlConnect" runat="server" Text="Connect" /></td></tr>
<tr><td></td><td><asp:RadioButton ID="rbHost" runat="server" GroupName="Monitor" AutoPostBack="true" Text="Host" /> <asp:RadioButton ID="rbVM" runat="server" GroupName="Monitor" AutoPostBack="true" Text="Virtual machine" /> <asp:DropDownList ID="ctlVirtualMachines" runat="server" /></td></tr>
<tr><td><asp:Label ID="Label1" runat="server" Text="Counters" /></td><td><asp:DataGrid ID="dgCounters" runat="server" AutoGenerateColumns="true" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlRefreshCounters" runat="server" Text="Refresh counters" /></td></tr>
<tr><td><asp:Label ID="Resultlbl" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
