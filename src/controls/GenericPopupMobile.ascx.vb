Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

''' <summary>
''' A message box over the page: a title, a message that may hold HTML and a button that closes it.
''' Its own update panel refreshes on every partial postback, so it shows after those too.
''' </summary>
Partial Public Class GenericPopupMobile
    Inherits System.Web.UI.UserControl

    Public Enum PopUpButton
        OK
    End Enum

    Public Enum PopUpIcon
        Warning
    End Enum

    Protected pnlPopup As Panel
    Protected lblTitle As Label
    Protected litMessage As Literal
    Protected btnPopupOK As HtmlInputButton

    ''' <summary>Shows the popup for this response; the last two arguments are passed empty by every caller and not read.</summary>
    Public Sub ShowPopup(button As PopUpButton, icon As PopUpIcon, title As String, message As String, reserved1 As String, reserved2 As String)
        pnlPopup.CssClass = "popup " & icon.ToString().ToLower()
        lblTitle.Text = title
        litMessage.Text = message
        btnPopupOK.Value = button.ToString()
        pnlPopup.Visible = True
    End Sub

End Class
