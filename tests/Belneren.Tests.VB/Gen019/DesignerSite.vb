Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit
Imports Belneren.Tests.LIC
Imports Belneren.Tests.Modular021

Namespace Gen019
    ' The designer's programs of the process GEN (019) on the running site, opened as the admin opens them:
    ' the EIPFREE menu (getMenus, menu code 02 or 03) links a program to its container, which frames the
    ' program's own page (apmodelg.formpage ../gen/<page>). A container without that frame yet opens the
    ' page of the metadata itself.
    Friend Class DesignerSite

        Friend Shared Function Program(ByVal cookies As CookieContainer, ByVal menu As String, ByVal pgid As String, ByVal page As String) As SitePage
            Dim links As String = ProgramContainerTests.Menu(cookies, "GEN", "apmodel", menu)
            Dim link As Match = Regex.Match(links, "loadpg\('\.\./common/([^']*)','" & pgid & "'")
            Assert.True(link.Success, links)
            Dim container As New SitePage("/common/" & link.Groups(1).Value & "?pgid=" & pgid, cookies)
            Dim frame As Match = Regex.Match(container.Html, "src=""\.\.(/gen/" & page & "\?[^""]*)""")
            Return New SitePage(If(frame.Success, WebUtility.HtmlDecode(frame.Groups(1).Value), "/gen/" & page), cookies)
        End Function

        ' The value of a named input of the page.
        Friend Shared Function Value(ByVal html As String, ByVal name As String) As String
            Dim input As Match = Regex.Match(html, "<input[^>]*name=""" & Regex.Escape(name) & """[^>]*>")
            Return WebUtility.HtmlDecode(Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value)
        End Function

        ' The text of an element by its id (a label, a message span).
        Friend Shared Function Text(ByVal html As String, ByVal id As String) As String
            Return WebUtility.HtmlDecode(Regex.Match(html, "id=""" & id & """[^>]*>([^<]*)<").Groups(1).Value)
        End Function

        ' The alerts the page's script shows.
        Friend Shared Function Alerts(ByVal html As String) As String
            Dim s As String = ""
            For Each m As Match In Regex.Matches(html, "alert\('([^']*)'\)")
                s &= m.Groups(1).Value & ";"
            Next
            Return s
        End Function

        ' The file that ExportData wrote (common/tmp) and the page opens in exportwindow.aspx.
        Friend Shared Function Exported(ByVal html As String, ByVal cookies As CookieContainer) As String
            Dim name As Match = Regex.Match(html, "exportwindow\.aspx\?name=([^']*)'")
            Assert.True(name.Success, html)
            Return New SitePage("/common/tmp/" & name.Groups(1).Value, cookies).Html
        End Function

        ' Posts the page back as multipart/form-data: its hidden fields, the given fields (name, value …) and
        ' the files (field name, file name, content).
        Friend Shared Function PostFiles(ByVal path As String, ByVal cookies As CookieContainer, ByVal html As String, ByVal fields() As String, ByVal ParamArray files() As Object) As String
            Dim boundary As String = "----" & Guid.NewGuid().ToString("N")
            Dim body As New IO.MemoryStream
            Dim part = Sub(head As String, content() As Byte)
                           Dim h() As Byte = Encoding.UTF8.GetBytes("--" & boundary & vbCrLf & head & vbCrLf & vbCrLf)
                           body.Write(h, 0, h.Length)
                           body.Write(content, 0, content.Length)
                           body.Write(Encoding.ASCII.GetBytes(vbCrLf), 0, 2)
                       End Sub
            For Each m As Match In Regex.Matches(html, "<input[^>]*type=""hidden""[^>]*>", RegexOptions.IgnoreCase)
                Dim name As String = Regex.Match(m.Value, "name=""([^""]*)""").Groups(1).Value
                If name <> "" AndAlso Array.IndexOf(fields, name) Mod 2 <> 0 Then part("Content-Disposition: form-data; name=""" & name & """", Encoding.UTF8.GetBytes(Value(html, name)))
            Next
            For i As Integer = 0 To fields.Length - 1 Step 2
                part("Content-Disposition: form-data; name=""" & fields(i) & """", Encoding.UTF8.GetBytes(fields(i + 1)))
            Next
            For i As Integer = 0 To files.Length - 1 Step 3
                part("Content-Disposition: form-data; name=""" & files(i) & """; filename=""" & files(i + 1) & """" & vbCrLf & "Content-Type: application/octet-stream", CType(files(i + 2), Byte()))
            Next
            Dim tail() As Byte = Encoding.ASCII.GetBytes("--" & boundary & "--" & vbCrLf)
            body.Write(tail, 0, tail.Length)
            Dim request As HttpWebRequest = CType(WebRequest.Create(SitePage.Site & path), HttpWebRequest)
            request.CookieContainer = cookies
            request.Method = "POST"
            request.ContentType = "multipart/form-data; boundary=" & boundary
            Using s As IO.Stream = request.GetRequestStream()
                body.WriteTo(s)
            End Using
            Using response As WebResponse = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream(), Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        End Function

    End Class
End Namespace
