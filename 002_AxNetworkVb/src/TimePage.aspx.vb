Imports System
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports AxNetwork

Partial Public Class TimePage
    Inherits Page

    ''' <summary>
    ''' Asks a time server for the current time through the AxNetwork Ntp object. The first load
    ''' shows the component's module and build and fills in a default server. On each click the
    ''' object is cleared and GetTime is called. The time and offset are read from the object only
    ''' when LastError is 0. The error code and its description are always shown.
    ''' </summary>
    Private objNtp As Ntp = New NtpClass


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Not IsPostBack Then
            ctlInfo.Text = String.Format("Module [{0}]; Build [{1}]", objNtp.Module, objNtp.Build)
            ctlTimeServer.Text = "time.example"
            ctlResult.Text = String.Empty
            ctlTimeInfo.Text = String.Empty
        End If
    End Sub


    Protected Sub ctlQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ctlQuery.Click
        objNtp.Clear()

        objNtp.GetTime(ctlTimeServer.Text)

        Dim lastError As Integer = objNtp.LastError
        ' A nonzero code leaves ctlTimeInfo as it was, so the time and offset are not shown.
        If (lastError = 0) Then
            ' The separators sit inside each number format: month 3 with "00/" gives "03/" and
            ' minute 5 with "00:" gives "05:". Together they build yyyy/MM/dd HH:mm:ss, and vbCrLf
            ' then ends the line.
            ctlTimeInfo.Text = String.Format("{0}{1}{2} {3}{4}{5} UTC" + vbCrLf, objNtp.Year.ToString("0000/"), objNtp.Month.ToString("00/"), _
                        objNtp.Day.ToString("00"), objNtp.Hour.ToString("00:"), objNtp.Minute.ToString("00:"), _
                        objNtp.Second.ToString("00"))
            ctlTimeInfo.Text += String.Format("Difference between Time Server and Local Computer: {0} seconds", objNtp.LocalOffsetSeconds)
        End If


        ' The code is saved once in lastError, and that same value is shown here and passed to
        ' GetErrorDescription.
        ctlResult.Text = String.Format("{0}: {1}", lastError, objNtp.GetErrorDescription(lastError))
    End Sub

End Class
