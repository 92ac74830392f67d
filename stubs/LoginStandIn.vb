'Stand-in for the sign-in page of the larger program, which is not part of this code.
'It answers ~/Login.aspx: it sets the session values that the page reads (HoCode, UserCode,
'UserName and DoCode) from what the user enters, then returns to ReturnUrl. It checks no password.
Public Class LoginStandIn
    Implements IHttpHandler, System.Web.SessionState.IRequiresSessionState

    Private Shared ReadOnly arrSessionKeys() As String = {"HoCode", "UserCode", "UserName", "DoCode"}

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim sReturnUrl As String = context.Request("ReturnUrl")
        If context.Request.HttpMethod = "POST" Then
            For Each sKey As String In arrSessionKeys
                context.Session(sKey) = context.Request.Form(sKey)
            Next
            context.Response.Redirect(IIf(String.IsNullOrEmpty(sReturnUrl), "~/", sReturnUrl))
            Return
        End If
        context.Response.ContentType = "text/html"
        context.Response.Write("<!DOCTYPE html><html><head><title>Sign in (stand-in)</title></head><body>" &
            "<h3>Sign in (stand-in, no password)</h3><form method=""post"">" &
            "<input type=""hidden"" name=""ReturnUrl"" value=""" & HttpUtility.HtmlAttributeEncode(sReturnUrl) & """ />")
        For Each sKey As String In arrSessionKeys
            context.Response.Write("<p><label>" & sKey & " <input name=""" & sKey & """ /></label></p>")
        Next
        context.Response.Write("<input type=""submit"" value=""Sign in"" /></form></body></html>")
    End Sub
End Class
