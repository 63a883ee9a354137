Partial Public Class zippassword
    Inherits System.Web.UI.Page

    Protected WithEvents ZipPassword As TextBox
    Protected WithEvents OKButton As Button

    Protected Sub OKButton_Click(sender As Object, e As EventArgs) Handles OKButton.Click
        If ZipPassword.Text = "" Then
            Response.Write("Please enter a zip password.")
        Else
            Session("ZipProtection") = ZipPassword.Text
            ' The password stays in the session. The opener page is then made to post back as
            ' ExportPasswordsButton, and this popup closes.
            Response.Write("<script>opener.__doPostBack('ExportPasswordsButton', ''); close();</script>")
        End If
    End Sub

End Class
