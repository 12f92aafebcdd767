<%@ Page Language="C#" MasterPageFile="~/Layout.master" AutoEventWireup="true" CodeBehind="Default.aspx.cs" Inherits="AxNetworkCSharp._Default" Title="Samples" %>
<asp:Content ID="Content1" ContentPlaceHolderID="container" runat="server">
<h2>Samples</h2>
<ul>
<li><a href="dns.aspx">DNS lookup</a></li>
<li><a href="ftp.aspx">FTP</a></li>
<li><a href="http.aspx">HTTP GET</a></li>
<li><a href="httppost.aspx">HTTP POST</a></li>
<li><a href="iptocountry.aspx">IP to country</a></li>
<li><a href="icmp.aspx">Ping (ICMP)</a></li>
<li><a href="radius.aspx">RADIUS</a></li>
<li><a href="rsh.aspx">Remote shell (rsh)</a></li>
<li><a href="scp.aspx">SCP</a></li>
<li><a href="sftp.aspx">SFTP</a></li>
<li><a href="snmp.aspx">SNMP</a></li>
<li><a href="snmptrap.aspx">SNMP trap</a></li>
<li><a href="ssh.aspx">SSH</a></li>
<li><a href="telnet.aspx">Telnet</a></li>
<li><a href="tftp.aspx">TFTP</a></li>
<li><a href="ntp.aspx">Time (NTP)</a></li>
<li><a href="traceroute.aspx">Trace route</a></li>
<li><a href="vmware.aspx">VMware ESXi</a></li>
<li><a href="wakeonlan.aspx">Wake-on-LAN</a></li>
<li><a href="xen.aspx">Xen</a></li>
</ul>
</asp:Content>
