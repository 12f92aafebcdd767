<%@ Page Language="VB" MasterPageFile="~/layout.Master" AutoEventWireup="false" CodeBehind="TimePage.aspx.vb" Inherits="AxNetworkVb.TimePage" Title="Time (NTP)" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>Time (NTP)</h2>
<form id="Form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="TimeServer" runat="server" Text="Time server" /></td><td><asp:TextBox ID="ctlTimeServer" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlQuery" runat="server" Text="Query" /></td></tr>
<tr><td><asp:Label ID="ResultCode" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
<tr><td><asp:Label ID="TimeInfo" runat="server" Text="Time" /></td><td><asp:TextBox ID="ctlTimeInfo" runat="server" TextMode="MultiLine" Rows="8" Columns="60" /></td></tr>
</table>
</form>
</asp:Content>
