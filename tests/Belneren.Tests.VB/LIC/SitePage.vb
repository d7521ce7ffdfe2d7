Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions

Namespace LIC
    ' A page of the running site (scripts/start.sh) as a browser sees it: a first GET, then postbacks
    ' that carry the hidden fields (__VIEWSTATE, __EVENTVALIDATION, ...) of the last answer.
    Friend Class SitePage
        ' BELNEREN_SITE points the tests at another copy of the site (a helper's own ports).
        Friend Shared ReadOnly Site As String = If(Environment.GetEnvironmentVariable("BELNEREN_SITE"), "http://127.0.0.1:8080")
        Private ReadOnly _url As String
        Private ReadOnly _cookies As New CookieContainer
        Friend Html As String

        Friend Sub New(ByVal path As String)
            _url = Site & path
            Html = Send(Nothing)
        End Sub

        ' The same, with the cookies of a browser that has logged in (Modular021.ProgramContainerTests.LoggedIn).
        Friend Sub New(ByVal path As String, ByVal cookies As CookieContainer)
            _url = Site & path
            _cookies = cookies
            Html = Send(Nothing)
        End Sub

        ' Posts the page back with the given fields (control name, value) added to its hidden fields.
        Friend Function PostBack(ByVal ParamArray fields() As String) As String
            Dim form As New StringBuilder
            For Each m As Match In Regex.Matches(Html, "<input[^>]*type=""hidden""[^>]*>", RegexOptions.IgnoreCase)
                Dim name As Match = Regex.Match(m.Value, "name=""([^""]*)""")
                Dim value As Match = Regex.Match(m.Value, "value=""([^""]*)""")
                ' a field given below (__EVENTTARGET …) replaces the hidden one
                If name.Success AndAlso Array.IndexOf(fields, name.Groups(1).Value) Mod 2 <> 0 Then Add(form, name.Groups(1).Value, If(value.Success, WebUtility.HtmlDecode(value.Groups(1).Value), ""))
            Next
            For i As Integer = 0 To fields.Length - 1 Step 2
                Add(form, fields(i), fields(i + 1))
            Next
            Html = Send(form.ToString)
            Return Html
        End Function

        Private Shared Sub Add(ByVal form As StringBuilder, ByVal name As String, ByVal value As String)
            If form.Length > 0 Then form.Append("&")
            form.Append(WebUtility.UrlEncode(name)).Append("=").Append(WebUtility.UrlEncode(value))
        End Sub

        Private Function Send(ByVal form As String) As String
            Dim request As HttpWebRequest = CType(WebRequest.Create(_url), HttpWebRequest)
            request.CookieContainer = _cookies
            If form IsNot Nothing Then
                request.Method = "POST"
                request.ContentType = "application/x-www-form-urlencoded"
                Dim body() As Byte = Encoding.UTF8.GetBytes(form)
                Using s As IO.Stream = request.GetRequestStream()
                    s.Write(body, 0, body.Length)
                End Using
            End If
            Using response As WebResponse = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream(), Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        End Function
    End Class
End Namespace
