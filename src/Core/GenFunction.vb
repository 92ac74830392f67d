Namespace Cylaza.Mediware.CAS.Core
    Public Class GenFunction
        'Appends the message and the exception to the log file that the appSetting LogFile names
        Public Sub AddToLogFile(ByVal sMessage As String, ByVal ex As Exception, ByVal sModule As String, ByVal sUserCode As String)
            Dim sPath As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings("LogFile"))
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sPath))
            IO.File.AppendAllText(sPath, DateTime.Now.ToString("dd/MM/yyyy HH:mm:ss") & " " & sMessage & vbCrLf & IIf(ex Is Nothing, "", ex.ToString & vbCrLf))
        End Sub

        Public Function GetDateString(ByVal dtDate As DateTime, ByVal sFormat As String) As String
            Return dtDate.ToString(sFormat, System.Globalization.CultureInfo.InvariantCulture)
        End Function

        'Sends a visitor with no signed-in user to the sign-in page, which returns to this URL
        Public Sub CheckSession()
            Dim oContext As HttpContext = HttpContext.Current
            If oContext.Session("UserCode") Is Nothing OrElse oContext.Session("UserCode").ToString = "" Then
                oContext.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(oContext.Request.RawUrl))
            End If
        End Sub
    End Class
End Namespace
