Partial Public Class snmptrap

    '''<summary>
    '''Form1 control.
    '''</summary>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ctlInfo control.
    '''</summary>
    Protected WithEvents ctlInfo As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''RemoteAgent control.
    '''</summary>
    Protected WithEvents RemoteAgent As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ctlAgent control.
    '''</summary>
    Protected WithEvents ctlAgent As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ctlPort control.
    '''</summary>
    Protected WithEvents ctlPort As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Community control.
    '''</summary>
    Protected WithEvents Community As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ctlCommunity control.
    '''</summary>
    Protected WithEvents ctlCommunity As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Protocol control.
    '''</summary>
    Protected WithEvents Protocol As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ctlProtocol control.
    '''</summary>
    Protected WithEvents ctlProtocol As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''SendOIDObjectID control.
    '''</summary>
    Protected WithEvents SendOIDObjectID As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ctlOID control.
    '''</summary>
    Protected WithEvents ctlOID As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''SendDataType control.
    '''</summary>
    Protected WithEvents SendDataType As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ctlDataType control.
    '''</summary>
    Protected WithEvents ctlDataType As Global.System.Web.UI.WebControls.DropDownList

    '''<summary>
    '''SendDataValue control.
    '''</summary>
    Protected WithEvents SendDataValue As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ctlDataValue control.
    '''</summary>
    Protected WithEvents ctlDataValue As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ctlGet control.
    '''</summary>
    Protected WithEvents ctlGet As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Result control.
    '''</summary>
    Protected WithEvents Result As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''ctlResult control.
    '''</summary>
    Protected WithEvents ctlResult As Global.System.Web.UI.WebControls.TextBox
End Class
