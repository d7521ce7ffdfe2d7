Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Xunit
Imports Belneren.Tests.LIC

Namespace Gen019
    ' The designer's pages as its user works them: a process saved in gen01process with its menu codes
    ' in SetMenuCode, a program model saved in gen01model (its default form groups come from
    ' AddApmodeg), the fields of a form group picked in gen01modelg. The toolbars post
    ' __doPostBack('btn', tag).
    Friend Class Designer
        Friend ReadOnly Cookies As CookieContainer = Modular021.ProgramContainerTests.LoggedIn()
        ' The key of this run: the store keeps the rows of earlier runs as long as the site runs.
        Friend ReadOnly Run As String = "G" & Guid.NewGuid().ToString("N").Substring(0, 5).ToUpperInvariant()

        Friend Function Open(ByVal path As String) As SitePage
            Return New SitePage(path, Cookies)
        End Function

        Friend Shared Function Alert(ByVal html As String) As String
            Dim m As Match = Regex.Match(html, "alert\('((?:[^'\\]|\\.)*)'\)")
            Return If(m.Success, m.Groups(1).Value, "")
        End Function

        ' A POST of its own body (a page method's JSON, a SOAP call), behind the login.
        Friend Function Post(ByVal path As String, ByVal contentType As String, ByVal body As String, ByVal ParamArray headers() As String) As String
            Dim request As HttpWebRequest = CType(WebRequest.Create(SitePage.Site & path), HttpWebRequest)
            request.CookieContainer = Cookies
            request.Method = "POST"
            request.ContentType = contentType
            For i As Integer = 0 To headers.Length - 1 Step 2
                request.Headers(headers(i)) = headers(i + 1)
            Next
            Dim data() As Byte = Encoding.UTF8.GetBytes(body)
            Using s As IO.Stream = request.GetRequestStream()
                s.Write(data, 0, data.Length)
            End Using
            Using response As WebResponse = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream(), Encoding.UTF8)
                Return reader.ReadToEnd()
            End Using
        End Function

        ' The EIPFREE menu of a process (005 getMenus), as the portal's script asks for it.
        Friend Function Menu(ByVal pid As String) As String
            Return Modular021.ProgramContainerTests.Menu(Cookies, pid, "apmenu", "")
        End Function

        ' A new process (gen01process, npg=newload).
        Friend Sub NewProcess(ByVal pid As String, ByVal name As String)
            Dim page As SitePage = Open("/gen/gen01process.aspx?npg=newload")
            page.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "pid", pid, "name", name, "porder", "9")
            Assert.Equal("儲存成功!", Alert(page.Html))
        End Sub

        ' Its menu codes (SetMenuCode): Add gives an empty line, OK saves the lines.
        Friend Sub MenuCodes(ByVal pid As String, ByVal ParamArray codeAndName() As String)
            Dim page As SitePage = Open("/gen/SetMenuCode.aspx?pid=" & pid)
            Dim fields As New List(Of String)
            For i As Integer = 0 To codeAndName.Length - 1 Step 2
                page.PostBack(fields.Concat(New String() {"BtnAdd", "新增"}).ToArray())
                Dim row As String = Regex.Matches(page.Html, "name=""(DataGrid1\$ctl\d+\$)Code""")(i \ 2).Groups(1).Value
                fields.AddRange(New String() {row & "Code", codeAndName(i), row & "Name", codeAndName(i + 1), row & "Porder", CStr(i \ 2 + 1)})
            Next
            page.PostBack(fields.Concat(New String() {"BtnOK", "存檔"}).ToArray())
            Assert.Contains("保存完成!", page.Html)
        End Sub

        ' A program model (gen01model, npg=newload) on a table (and a detail table); AddApmodeg gives it its form groups.
        Friend Function NewProgram(ByVal pid As String, ByVal pgid As String, ByVal codept As String, ByVal table As String, Optional ByVal detailTable As String = "") As SitePage
            Dim page As SitePage = Open("/gen/gen01model.aspx?npg=newload")
            page.PostBack("__EVENTTARGET", "btn", "__EVENTARGUMENT", "Save", "pgid", pgid, "name", "Program " & pgid, "pid", pid, "apmenucode", "01",
                          "porder", "1", "codept", codept, "codeap", "01", "isdisplay", "on", "tbnamem", table, "tbnames", detailTable,
                          "qrycheck", "on", "inscheck", "on", "updcheck", "on", "delcheck", "on")
            Assert.Equal("儲存成功!", Alert(page.Html))
            Return page
        End Function

        ' A process with one menu and a program on the company table (011 comp).
        Friend Function Program(ByVal codept As String) As String
            NewProcess(Run, "Process " & Run)
            MenuCodes(Run, "01", "Setup")
            NewProgram(Run, Run & "P1", codept, "comp")
            Return Run & "P1"
        End Function

        ' The options of a list box or drop-down list (value;value;...).
        Friend Shared Function Options(ByVal html As String, ByVal id As String) As String
            Dim s As String = ""
            For Each m As Match In Regex.Matches(Regex.Match(html, "<select[^>]*id=""" & id & """.*?</select>", RegexOptions.Singleline).Value, "<option[^>]*value=""([^""]*)""")
                If m.Groups(1).Value <> "" Then s &= m.Groups(1).Value & ";"
            Next
            Return s
        End Function
    End Class
End Namespace
