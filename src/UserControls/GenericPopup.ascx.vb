Imports System.Web
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

''' <summary>
''' A modal box with a title, a message (HTML) and a button that closes it. It has an UpdatePanel
''' of its own, so it also shows after a partial postback of another panel.
''' </summary>
Public Class GenericPopup
    Inherits System.Web.UI.UserControl

    Public Enum PopUpButton
        OK
    End Enum

    Public Enum PopUpIcon
        Failure_4
    End Enum

    Public Enum PopUpWidth
        Width1
    End Enum

    Protected WithEvents pnlPopup As Panel
    Protected WithEvents litTitle As Literal
    Protected WithEvents litMessage As Literal
    Protected WithEvents btnClose As HtmlInputButton

    ''' <summary>
    ''' Shows the box on this response. The icon and width are CSS classes of the box; the last
    ''' two arguments come empty from every caller and are not used.
    ''' </summary>
    Public Sub ShowPopup(ByVal button As PopUpButton, ByVal icon As PopUpIcon, ByVal width As PopUpWidth, ByVal title As String, ByVal message As String, ByVal notUsed1 As String, ByVal notUsed2 As String)
        pnlPopup.Visible = True
        pnlPopup.CssClass = "popup " & icon.ToString() & " " & width.ToString()
        litTitle.Text = HttpUtility.HtmlEncode(title)
        litMessage.Text = message
        btnClose.Value = button.ToString()
    End Sub

End Class
