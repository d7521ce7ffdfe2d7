Imports System.Net
Imports System.Text.RegularExpressions
Imports Belneren.Tests.LIC

Namespace Gen019
    ''' <summary>
    ''' What a browser posts back from a designer page (SitePage.PostBack adds only the hidden fields):
    ''' every enabled text box, checked box, selected option and text area of the form, with the given
    ''' fields changed (name, value; a value of Nothing leaves the field out, as an unchecked box).
    ''' </summary>
    Friend Module BrowserForm

        Friend Function Submit(ByVal page As SitePage, ByVal ParamArray changes() As String) As String
            Dim fields As New List(Of String())
            For Each m As Match In Regex.Matches(page.Html, "<input([^>]*)>")
                Dim type As String = Attr(m.Groups(1).Value, "type").ToLower()
                If type = "" Then type = "text"
                If Attr(m.Groups(1).Value, "disabled") <> "" OrElse Not {"text", "checkbox", "radio"}.Contains(type) Then Continue For
                If type <> "text" AndAlso Attr(m.Groups(1).Value, "checked") = "" Then Continue For
                Dim value As String = Attr(m.Groups(1).Value, "value")
                fields.Add({Attr(m.Groups(1).Value, "name"), If(value = "" AndAlso type <> "text", "on", value)})
            Next
            For Each m As Match In Regex.Matches(page.Html, "<select([^>]*)>(.*?)</select>", RegexOptions.Singleline)
                Dim chosen As Match = Regex.Match(m.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
                If Not chosen.Success AndAlso Attr(m.Groups(1).Value, "multiple") = "" Then chosen = Regex.Match(m.Groups(2).Value, "<option value=""([^""]*)""")
                If chosen.Success AndAlso Attr(m.Groups(1).Value, "disabled") = "" Then fields.Add({Attr(m.Groups(1).Value, "name"), WebUtility.HtmlDecode(chosen.Groups(1).Value)})
            Next
            For Each m As Match In Regex.Matches(page.Html, "<textarea([^>]*)>(.*?)</textarea>", RegexOptions.Singleline)
                fields.Add({Attr(m.Groups(1).Value, "name"), WebUtility.HtmlDecode(m.Groups(2).Value).TrimStart(ControlChars.Cr, ControlChars.Lf)})
            Next
            For i As Integer = 0 To changes.Length - 1 Step 2
                fields.RemoveAll(Function(f) f(0) = changes(i))
                If changes(i + 1) IsNot Nothing Then fields.Add({changes(i), changes(i + 1)})
            Next
            Return page.PostBack(fields.SelectMany(Function(f) f).ToArray())
        End Function

        ''' <summary>
        ''' The value of an input (text box) of the page.
        ''' </summary>
        Friend Function Value(ByVal html As String, ByVal name As String) As String
            For Each m As Match In Regex.Matches(html, "<input([^>]*)>")
                If Attr(m.Groups(1).Value, "name") = name Then Return Attr(m.Groups(1).Value, "value")
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The option values of a list of the page, each followed by ";".
        ''' </summary>
        Friend Function Options(ByVal html As String, ByVal name As String) As String
            Dim list As Match = Regex.Match(html, "<select[^>]*name=""" & Regex.Escape(name) & """[^>]*>(.*?)</select>", RegexOptions.Singleline)
            Dim s As String = ""
            For Each m As Match In Regex.Matches(list.Groups(1).Value, "value=""([^""]*)""")
                s &= WebUtility.HtmlDecode(m.Groups(1).Value) & ";"
            Next
            Return s
        End Function

        ''' <summary>
        ''' A postback of the page as a browser sends a form with a file input (multipart/form-data):
        ''' its hidden fields, the button pressed and the file (an empty name: no file chosen).
        ''' </summary>
        Friend Function PostFile(ByVal path As String, ByVal cookies As CookieContainer, ByVal html As String, ByVal button As String, ByVal field As String, ByVal fileName As String, ByVal content As String) As String
            Dim boundary As String = "----" & Guid.NewGuid().ToString("N")
            Dim body As New Text.StringBuilder
            For Each m As Match In Regex.Matches(html, "<input[^>]*type=""hidden""[^>]*>")
                body.Append("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & Attr(m.Value, "name") & """" & vbCrLf & vbCrLf & Attr(m.Value, "value") & vbCrLf)
            Next
            body.Append("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & button & """" & vbCrLf & vbCrLf & "x" & vbCrLf)
            body.Append("--" & boundary & vbCrLf & "Content-Disposition: form-data; name=""" & field & """; filename=""" & fileName & """" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf & content & vbCrLf)
            body.Append("--" & boundary & "--" & vbCrLf)
            Dim request As HttpWebRequest = CType(WebRequest.Create(SitePage.Site & path), HttpWebRequest)
            request.CookieContainer = cookies
            request.Method = "POST"
            request.ContentType = "multipart/form-data; boundary=" & boundary
            Dim bytes() As Byte = Text.Encoding.UTF8.GetBytes(body.ToString())
            Using s As IO.Stream = request.GetRequestStream()
                s.Write(bytes, 0, bytes.Length)
            End Using
            Using response As WebResponse = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream(), Text.Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        End Function

        Private Function Attr(ByVal tag As String, ByVal name As String) As String
            Dim m As Match = Regex.Match(tag, "(?:^|\s)" & name & "(?:=""([^""]*)"")?(?=[\s/]|$)")
            If Not m.Success Then Return ""
            Return If(m.Groups(1).Success, WebUtility.HtmlDecode(m.Groups(1).Value), name)
        End Function

    End Module
End Namespace
