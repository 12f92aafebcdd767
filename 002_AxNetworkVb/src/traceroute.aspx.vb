Imports AxNetwork

Public Partial Class traceroute
    Inherits System.Web.UI.Page
    Private objTraceRoute As New AxNetwork.TraceRoute

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not Me.IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objTraceRoute.Module, objTraceRoute.Build)

            ctlHost.Text = "trace-target.example"
            ctlMaxHops.Text = "30"
        End If
    End Sub

    Protected Sub ctlTraceRoute_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlTraceRoute.Click
        Dim max_hops As Int32 = 0
        ' A non-numeric value is reported as code -1 in the same 'code: description' form as
        ' component errors, and no trace is started.
        If Int32.TryParse(ctlMaxHops.Text, max_hops) = False Then
            ctlResult.Text = String.Format("{0}: {1}", "-1", "Max Hops must be numeric.")
            Return
        End If

        objTraceRoute.MaxHops = max_hops
        objTraceRoute.ResolveHostName = (ctlResolveHostname.Checked = True)

        ' FindFirstHop must run before FindNextHop, and the result box reports only this first
        ' call's error.
        Dim objHop As TraceHop = objTraceRoute.FindFirstHop(ctlHost.Text)
        ctlResult.Text = String.Format("{0}: {1}", objTraceRoute.LastError, objTraceRoute.GetErrorDescription(objTraceRoute.LastError))

        ctlRoute.Text = ""
        ' The loop stops at the first nonzero LastError, so the hop from that failing call is
        ' never printed; if the first hop fails, the route box stays empty.
        While (objTraceRoute.LastError = 0)
            ctlRoute.Text += String.Format("#{0}, IP: {1} [ {2} ], Time: {3}ms." & vbNewLine, objHop.Hop, objHop.IP, objHop.Host, objHop.ResponseTime)

            objHop = objTraceRoute.FindNextHop()
        End While
    End Sub
End Class
