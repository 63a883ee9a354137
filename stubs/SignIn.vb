' Stand-in for the product's sign-in: copies its query values into the session, checks no password.
Public Class SignIn
    Implements IHttpHandler, SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim query = context.Request.QueryString
        If query("UserID") = "" Then
            context.Response.Write("<form>User ID <input name=UserID><input type=hidden name=ScreenResolution value=1920x1080>" &
                "<input type=hidden name=ReturnUrl value=""" & HttpUtility.HtmlAttributeEncode(query("ReturnUrl")) & """></form>")
            Return
        End If
        For Each key As String In query
            context.Session(key) = query(key)
        Next
        context.Response.Redirect(query("ReturnUrl"))
    End Sub
End Class
