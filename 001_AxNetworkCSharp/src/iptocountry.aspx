<%@ Page Language="C#" MasterPageFile="~/Layout.master" AutoEventWireup="true" CodeBehind="iptocountry.aspx.cs" Inherits="AxNetworkCSharp.iptocountry" Title="IP to country" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>IP to country</h2>
<form id="Form1" runat="server">
<table>
<tr><td colspan="2"><asp:Label ID="ctlInfo" runat="server" Text="Module information" /></td></tr>
<tr><td><asp:Label ID="Host" runat="server" Text="Host" /></td><td><asp:TextBox ID="ctlHost" runat="server" Columns="40" /></td></tr>
<tr><td></td><td><asp:Button ID="ctlQuery" runat="server" Text="Query" OnClick="ctlQuery_Click" /></td></tr>
<tr><td><asp:Label ID="Result" runat="server" Text="Result" /></td><td><asp:TextBox ID="ctlResult" runat="server" TextMode="MultiLine" Rows="2" Columns="60" /></td></tr>
<tr><td><asp:Label ID="CountryCode" runat="server" Text="Country code" /></td><td><asp:TextBox ID="ctlCountryCode" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="CountryCodeEx" runat="server" Text="Country code (3 letters)" /></td><td><asp:TextBox ID="ctlCountryCodeEx" runat="server" Columns="40" /></td></tr>
<tr><td><asp:Label ID="CountryName" runat="server" Text="Country name" /></td><td><asp:TextBox ID="ctlCountryName" runat="server" Columns="40" /></td></tr>
</table>
</form>
</asp:Content>
