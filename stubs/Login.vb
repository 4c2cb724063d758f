'=================================================================
' Stand-in for the sign-in service, mapped to ~/Login.aspx in web.config. It asks for a user
' code, keeps it in Session("UserCode") and returns to the page named by ReturnUrl; an empty
' code asks again. The form posts back to its own address, ReturnUrl included. It checks no
' password.
'-----------------------------------------------------------------
Public Class LoginStub
    Implements System.Web.IHttpHandler
    Implements System.Web.SessionState.IRequiresSessionState

    Public ReadOnly Property IsReusable As Boolean Implements System.Web.IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As System.Web.HttpContext) Implements System.Web.IHttpHandler.ProcessRequest
        Dim returnUrl As String = If(context.Request("ReturnUrl"), "DynHTMLForm.aspx")
        Dim userCode As String = If(context.Request.Form("UserCode"), "").Trim()
        If userCode <> "" Then
            context.Session("UserCode") = userCode
            context.Response.Redirect(returnUrl, False)
            Return
        End If
        context.Response.ContentType = "text/html"
        context.Response.Write("<!DOCTYPE HTML><html><head><title>Sign in</title></head><body><form method=""post"">" &
            "<label for=""UserCode"">User code</label> <input type=""text"" id=""UserCode"" name=""UserCode"" autofocus/> " &
            "<input type=""submit"" value=""Sign in""/>" & If(context.Request.HttpMethod = "POST", " Please enter a user code", "") &
            "</form></body></html>")
    End Sub
End Class
