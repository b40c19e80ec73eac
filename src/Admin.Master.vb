Partial Public Class Admin
    Inherits System.Web.UI.MasterPage

    Public Sub SetHeader(ByVal text As String)
        lblHeader.Text = text
    End Sub

    Public Sub ShowMessage(ByVal text As String)
        ' The pages pass exception texts here, encoded so that their angle brackets show as
        ' written.
        lblMessage.Text = Server.HtmlEncode(text)
    End Sub
End Class
