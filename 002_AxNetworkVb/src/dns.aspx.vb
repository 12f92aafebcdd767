' Runs a DNS query through the AxNetwork component and shows each returned record as text on the
' page. On the first request, the page shows the component's module and build and fills the server
' and host boxes with example values. The lookup button queries all record types and walks the
' records with GetFirstRecord and GetNextRecord. It turns each record into text with
' GetDnsRecordInfo and shows the lookup's error code with its description.
Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Net

Partial Public Class dns
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' As page fields, these objects are created anew on every request.
    ''' </summary>
    Dim objDnsServer As New AxNetwork.DnsServer
    Dim objConstants As New AxNetwork.NwConstants

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Defaults are set only on the first request, so values the user typed stay in the boxes
        ' on postbacks.
        If Not IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objDnsServer.Module, objDnsServer.Build)
            ctlDnsServer.Text = "ns1.nameserver.example"
            ctlHost.Text = "lookup-target.example"
            ctlResult.Text = String.Empty
            ctlQueryResults.Text = String.Empty
        End If
    End Sub

    Protected Sub ctlLookup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ctlLookup.Click

        Dim objDnsRecord As AxNetwork.DnsRecord
        Dim nResult As Integer

        ' The loop below appends to this text, so it is emptied first; otherwise the previous
        ' lookup's records would remain.
        ctlQueryResults.Text = String.Empty

        objDnsServer.Clear()
        objDnsServer.Server = ctlDnsServer.Text
        objDnsServer.Lookup(ctlHost.Text, objConstants.nwDNS_TYPE_ANY)
        ' nResult keeps the lookup's own code, not the code that ends the record loop, so the
        ' outcome line reports whether the query succeeded.
        nResult = objDnsServer.LastError
        If (nResult = 0) Then
            objDnsRecord = CType(objDnsServer.GetFirstRecord(), AxNetwork.DnsRecord)
            ' The loop stops once LastError is nonzero after a fetch; if GetFirstRecord already
            ' sets it, no records are shown.
            Do While objDnsServer.LastError = 0

                ctlQueryResults.Text = ctlQueryResults.Text & GetDnsRecordInfo(objDnsRecord)

                objDnsRecord = CType(objDnsServer.GetNextRecord(), AxNetwork.DnsRecord)
            Loop
        End If

        ctlResult.Text = String.Format("{0}: {1}", nResult, objDnsServer.GetErrorDescription(nResult))

    End Sub

    ''' <summary>
    ''' The parameter and return type are untyped, so the property reads are late-bound and the text
    ''' comes back as Object. A type with no matching case gets only the TTL line. An A record, for
    ''' example, gives Type, Name, IPv4 Address and TTL lines, then a blank line.
    ''' </summary>
    Function GetDnsRecordInfo(ByVal objDnsRecord)
        Dim strText As String
        Dim nType As Integer
        strText = String.Empty

        nType = objDnsRecord.Type
        Select Case nType

            Case objConstants.nwDNS_TYPE_A
                strText = strText + "Type             : A" + vbCrLf
                strText = strText & "Name             : " & objDnsRecord.Name & vbCrLf
                strText = strText & "IPv4 Address     : " & objDnsRecord.Address & vbCrLf

            Case objConstants.nwDNS_TYPE_AAAA
                strText = strText + "Type             : AAAA" + vbCrLf
                strText = strText & "Name             : " & objDnsRecord.Name & vbCrLf
                strText = strText & "IPv6 Address     : " & objDnsRecord.Address & vbCrLf

            Case objConstants.nwDNS_TYPE_CNAME
                strText = strText + "Type             : CNAME" + vbCrLf
                strText = strText & "Name             : " & objDnsRecord.Name & vbCrLf
                ' The CNAME alias, like the PTR host below, is read from the Address property.
                strText = strText & "Alias            : " & objDnsRecord.Address & vbCrLf

            Case objConstants.nwDNS_TYPE_MX
                strText = strText + "Type             : MX" + vbCrLf
                strText = strText & "Name             : " & objDnsRecord.Name & vbCrLf
                strText = strText & "Preference       : " & objDnsRecord.Preference & vbCrLf
                strText = strText & "Mail Exchange    : " & objDnsRecord.MailExchange & vbCrLf

            Case objConstants.nwDNS_TYPE_NS
                strText = strText + "Type             : NS" + vbCrLf
                strText = strText & "Name             : " & objDnsRecord.Name & vbCrLf
                strText = strText & "Name Server      : " & objDnsRecord.NameServer & vbCrLf

            Case objConstants.nwDNS_TYPE_PTR
                strText = strText + "Type             : PTR" + vbCrLf
                strText = strText & "Name             : " & objDnsRecord.Name & vbCrLf
                strText = strText & "Host             : " & objDnsRecord.Address & vbCrLf

            Case objConstants.nwDNS_TYPE_SOA
                strText = strText + "Type             : SOA" + vbCrLf
                strText = strText & "Name             : " & objDnsRecord.Name & vbCrLf
                strText = strText & "Name Server      : " & objDnsRecord.NameServer & vbCrLf
                strText = strText & "MailBox          : " & objDnsRecord.MailBox & vbCrLf
                strText = strText & "Serial           : " & objDnsRecord.SerialNumber & vbCrLf
                strText = strText & "Refresh          : " & objDnsRecord.RefreshInterval & vbCrLf
                strText = strText & "Retry Interval   : " & objDnsRecord.RetryInterval & vbCrLf
                strText = strText & "Expiration Limit : " & objDnsRecord.ExpirationLimit & vbCrLf
                strText = strText & "Minimum TTL      : " & objDnsRecord.MinimumTTL & vbCrLf

        End Select

        ' Every record ends with its TTL and an empty line, which separates the records in the
        ' combined output.
        strText = strText & "TTL              : " & objDnsRecord.TTL & vbCrLf & vbCrLf

        GetDnsRecordInfo = strText

    End Function

End Class
