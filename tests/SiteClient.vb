Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

'A browser's session on the site that run.sh started: cookies, the page's hidden fields and its postbacks
Public Class SiteClient
    Public Const SiteUrl As String = "http://127.0.0.1:8080/"
    ''' <summary>
    ''' The shared cookie container carries the session cookie from SignIn to later requests.
    ''' Redirects are not followed, so a test sees the redirect response itself, and Html holds that
    ''' response's body.
    ''' </summary>
    Private ReadOnly objClient As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer, .AllowAutoRedirect = False})
    Public PageUrl As String
    Public Html As String

    ''' <summary>
    ''' The URL is resolved against SiteUrl. The call blocks on .Result, and the body it reads
    ''' replaces Html, which PostBack and Shows then parse.
    ''' </summary>
    Public Function Send(ByVal sUrl As String, Optional ByVal objContent As HttpContent = Nothing) As HttpResponseMessage
        Dim objResponse As HttpResponseMessage = IIf(objContent Is Nothing, objClient.GetAsync(New Uri(New Uri(SiteUrl), sUrl)).Result, objClient.PostAsync(New Uri(New Uri(SiteUrl), sUrl), objContent).Result)
        Html = objResponse.Content.ReadAsStringAsync.Result
        Return objResponse
    End Function

    ''' <summary>
    ''' The login form is posted with UserName always "Tester".
    ''' </summary>
    Public Function SignIn(ByVal sHoCode As String, ByVal sUserCode As String, ByVal sDoCode As String, Optional ByVal sLoginUrl As String = "Login.aspx") As HttpResponseMessage
        Return Send(sLoginUrl, New FormUrlEncodedContent(New Dictionary(Of String, String) From {{"HoCode", sHoCode}, {"UserCode", sUserCode}, {"UserName", "Tester"}, {"DoCode", sDoCode}}))
    End Function

    'Opens the page for arrKeys (pt_no, visitno, docode) as the menu of the larger program links it
    Public Function Open(ByVal arrKeys() As String, Optional ByVal sStatus As String = "P", Optional ByVal sVisitDate As String = Nothing) As HttpResponseMessage
        ' PageUrl is stored so that PostBack posts back to the same page. For example, keys
        ' {"P1","V1","D1"} give
        ' CareDesk/OPConsult.aspx?pt_no=P1&VisitNo=V1&DoCode=D1&VisitDate=(today as
        ' dd/MM/yyyy)&VisitStatus=P.
        PageUrl = "CareDesk/OPConsult.aspx?pt_no=" & arrKeys(0) & "&VisitNo=" & arrKeys(1) & "&DoCode=" & arrKeys(2) &
            "&VisitDate=" & If(sVisitDate, Date.Today.ToString("dd/MM/yyyy")) & "&VisitStatus=" & sStatus
        Return Send(PageUrl)
    End Function

    'A full postback of the form, as a click on the control sTarget sends it
    Public Function PostBack(ByVal sTarget As String, ParamArray arrFields() As String) As HttpResponseMessage
        Dim dicFields As New Dictionary(Of String, String)
        ' This matches hidden inputs only when their attributes appear in the order type, name,
        ' id, value. Values are HTML-decoded because FormUrlEncodedContent encodes them again.
        For Each m As Match In Regex.Matches(Html, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]*"" value=""([^""]*)""")
            dicFields(m.Groups(1).Value) = WebUtility.HtmlDecode(m.Groups(2).Value)
        Next
        ' The remarks textarea is not an input, so it is scraped separately. If it is absent, it
        ' is sent as an empty string.
        dicFields("txtRemarks") = WebUtility.HtmlDecode(Regex.Match(Html, "<textarea name=""txtRemarks""[^>]*>([^<]*)<").Groups(1).Value)
        dicFields("__EVENTTARGET") = sTarget
        ' arrFields holds name and value pairs that override scraped fields, e.g. ("txtRemarks",
        ' "ok"). An odd count fails on i + 1.
        For i As Integer = 0 To arrFields.Length - 1 Step 2
            dicFields(arrFields(i)) = arrFields(i + 1)
        Next
        Return Send(PageUrl, New FormUrlEncodedContent(dicFields))
    End Function

    Public Function Shows(ByVal sId As String) As String
        ' This returns the decoded, trimmed text between the tag carrying id sId and the next "<".
        ' It returns "" when nothing matches. sId goes into the pattern unescaped.
        Return WebUtility.HtmlDecode(Regex.Match(Html, "id=""" & sId & """[^>]*>([^<]*)<").Groups(1).Value).Trim
    End Function
End Class
