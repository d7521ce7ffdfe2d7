Imports System.IO
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports Belneren.Web
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI.HtmlControls
Imports Belneren.Tests.Grid
Imports Xunit

Namespace UI
    ''' <summary>
    ''' A form with one input of each kind, as the generated f pages declare them: the lists bound on
    ''' the first load from queries on the site's database, the key compid read-only, memo required.
    ''' After the form it writes the iValue of every input, as the toolbar reads them to save.
    ''' </summary>
    Public Class InputFormPage
        Inherits Page
        Protected form1 As New HtmlForm
        Protected compid As New iTextBox
        Protected memo As New iTextBox
        Protected amt As New iTextBoxNumeric
        Protected indate As New iTextBoxDate
        Protected yymm As New iTextBoxMonth
        Protected isok As New iCheckBox
        Protected kind As New iDropDownList
        Protected buydate As New iDropDownList
        Protected kinds As New iListBox
        Protected pay As New iRadioButtonList
        Protected userid As New iHtmlInputHidden
        Protected begdate As New iSelectDate
        Protected custid As New iDropDownInput

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            form1.ID = "form1"
            Controls.Add(form1)
            Dim ids() As String = {"compid", "memo", "amt", "indate", "yymm", "isok", "kind", "buydate", "kinds", "pay", "userid", "begdate", "custid"}
            Dim inputs() As Control = {compid, memo, amt, indate, yymm, isok, kind, buydate, kinds, pay, userid, begdate, custid}
            For i As Integer = 0 To inputs.Length - 1
                inputs(i).ID = ids(i)
                form1.Controls.Add(inputs(i))
            Next
            compid.ReadOnly = True
            memo.AllowNull = False
            memo.Title = "memo"
            isok.ValueType = iValueType.YN
            kinds.SelectionMode = System.Web.UI.WebControls.ListSelectionMode.Multiple
            MyBase.OnInit(e)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            If Not IsPostBack Then
                compid.iValue = "01"
                Const codes As String = "select name, code from (values ('Cash','01'),('Bank','02')) t(name, code) order by code"
                kind.DataBind(codes, True, iItemType.ItemIsString, "02")
                buydate.DataBind("select d, k from (values (date '2024-01-05', 'a')) t(d, k)", False, iItemType.ItemIsDate)
                kinds.DataBind(codes, False, iItemType.ItemIsString, "")
                pay.DataBind(codes, "")
            End If
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            MyBase.Render(writer)
            writer.Write("<pre id=""values"">")
            For Each c As Control In form1.Controls
                writer.Write(c.ID & "=" & CType(c, iWebControl).iValue & ";")
            Next
            writer.Write("custid_Text=" & custid.Text & ";</pre>")
        End Sub
    End Class

    ''' <summary>
    ''' A date-period list (iDatePeriod) on a form; after the form it writes the server range of the
    ''' chosen period.
    ''' </summary>
    Public Class DatePeriodPage
        Inherits Page
        Protected form1 As New HtmlForm
        Protected period As New iDatePeriod

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            form1.ID = "form1"
            Controls.Add(form1)
            period.ID = "period"
            form1.Controls.Add(period)
            MyBase.OnInit(e)
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            MyBase.Render(writer)
            writer.Write("<pre id=""range"">" & period.iValueStart & "-" & period.iValueEnd & "</pre>")
        End Sub
    End Class

    ''' <summary>
    ''' A form that shows a message (iMessage.MsgBox) whose text holds a bare line feed, as text read
    ''' from the database can.
    ''' </summary>
    Public Class MessagePage
        Inherits Page
        Protected form1 As New HtmlForm

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            form1.ID = "form1"
            Controls.Add(form1)
            MyBase.OnInit(e)
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            Belneren.Web.Utility.iMessage.MsgBox(Me, "first line" & vbLf & "second line")
            MyBase.OnLoad(e)
        End Sub
    End Class

    <Collection("GridSite")>
    Public Class InputControlsTests
        Private Const FormPage As String = "Belneren.Tests.UI.InputFormPage, Belneren.Tests.VB"

        Private Shared Function GetForm() As String
            Dim html As String = GridSite.Host.Request(FormPage, "UI/InputForm.aspx", Nothing)
            Assert.DoesNotContain("EXCEPTION", html)
            Return html
        End Function

        ' A key of the site's SystemSettings.xml.
        Private Shared Function Setting(ByVal key As String) As String
            Dim doc As New Xml.XmlDocument
            doc.Load(Path.Combine(GridSite.Root, "xmldata", "SystemSettings.xml"))
            Dim node As Xml.XmlNode = doc.SelectSingleNode("SystemSettings/" & key)
            If node Is Nothing Then Return ""
            Return node.InnerText
        End Function

        Private Shared Function Values(ByVal html As String) As String
            Return Text.RegularExpressions.Regex.Match(html, "<pre id=""values"">([^<]*)</pre>").Groups(1).Value
        End Function

        ' A list bound from a query on the database: the blank first item, the first column as text
        ' and the second as value, the given value selected; dates shown as yyyy/MM/dd.
        <Fact>
        Public Sub DataBindGivesBlankItemAndRowsOfTheQuery()
            Dim html As String = GetForm()
            Dim kind As String = Text.RegularExpressions.Regex.Match(html, "<select[^>]*name=""kind""[^>]*>(.*?)</select>", Text.RegularExpressions.RegexOptions.Singleline).Groups(1).Value
            Dim options As Text.RegularExpressions.MatchCollection = Text.RegularExpressions.Regex.Matches(kind, "<option([^>]*)>([^<]*)</option>")
            Assert.Equal(3, options.Count)
            Assert.Contains("value=""""", options(0).Groups(1).Value)
            Assert.Equal("", options(0).Groups(2).Value)
            Assert.Contains("value=""01""", options(1).Groups(1).Value)
            Assert.Equal("Cash", options(1).Groups(2).Value)
            Assert.Contains("selected", options(2).Groups(1).Value)
            Assert.Contains(">2024/01/05</option>", html)
            Assert.Contains("kind=02;", Values(html))
        End Sub

        ' After a postback each input kind gives back as iValue what the browser posted.
        <Fact>
        Public Sub EachInputKindReadsBackThePostedValue()
            Dim html As String = GetForm()
            Dim form As String = GridSite.PostBack(html, "memo=note&amt=1%2C234.50&indate=2024%2F02%2F29&yymm=2024%2F03&isok=on&kind=01" & _
                "&kinds=01&kinds=02&pay=02&userid=admin&begdate=2024%2F03%2F01&custid=C01&custid_Text=ACME&compid=01")
            Dim back As String = Values(GridSite.Host.Request(FormPage, "UI/InputForm.aspx", form))
            For Each expected As String In {"memo=note;", "amt=1234.50;", "indate=2024/02/29;", "yymm=2024/03;", "isok=Y;", "kind=01;", _
                                             "kinds=01,02;", "pay=02;", "userid=admin;", "begdate=2024/03/01;", "custid=C01;", "custid_Text=ACME;", "compid=01;"}
                Assert.Contains(expected, back)
            Next
            back = Values(GridSite.Host.Request(FormPage, "UI/InputForm.aspx", GridSite.PostBack(html, "kind=01&compid=01")))
            Assert.Contains("isok=N;", back)
        End Sub

        ' The key the data process made read-only renders read-only in the readonlycolor of the
        ' settings; a required box takes notallowemptycolor.
        <Fact>
        Public Sub ReadOnlyControlRendersReadOnly()
            Dim html As String = GetForm()
            Dim key As String = Text.RegularExpressions.Regex.Match(html, "<input[^>]*name=""compid""[^>]*>").Value
            Assert.Contains("readonly=""readonly""", key.ToLower)
            Assert.Contains("background-color:" & Setting("readonlycolor"), key)
            Dim memo As String = Text.RegularExpressions.Regex.Match(html, "<input[^>]*name=""memo""[^>]*>").Value
            Assert.Contains("background-color:" & Setting("notallowemptycolor"), memo)
        End Sub

        ' Numeric and date boxes emit their client check, which refuses what is not a number or a date
        ' before the form posts (the required box its own); the page includes Verify.js for them.
        <Fact>
        Public Sub NumericAndDateBoxesEmitTheirClientCheck()
            Dim html As String = GetForm()
            Assert.Contains("BelnerenScript.WebControls.Numeric(document.getElementById(""amt""),1,2,true,", html)
            Assert.Contains("BelnerenScript.WebControls.DateCheck(document.getElementById(""indate""),false,", html)
            Assert.Contains("BelnerenScript.WebControls.DateCheck(document.getElementById(""yymm""),true,", html)
            Assert.Contains("<input type=""text"" name=""begdate"" id=""begdate""", html)
            Assert.DoesNotContain("<span id=""begdate""", html)
            Assert.Contains("BelnerenScript.WebControls.AddSubmit(document.getElementById(""memo""),""memo"")", html)
            Assert.Matches("<script src=""[^""]*WebResource.axd\?d=[^""]+"" type=""text/javascript""></script>", html)
        End Sub

        ' The script those checks call is embedded as the web resource the controls include.
        <Fact>
        Public Sub VerifyScriptIsEmbeddedWithTheChecksTheControlsCall()
            Dim asm As Reflection.Assembly = GetType(iTextBox).Assembly
            Dim js As String
            Using s As Stream = asm.GetManifestResourceStream("Belneren.Web.Verify.js")
                Assert.NotNull(s)
                js = New StreamReader(s).ReadToEnd
            End Using
            For Each fn As String In {"W.AddSubmit", "W.Numeric", "W.DateCheck", "W.ExcludeChars", "W.CheckBoxList", "BelnerenScript_WebControls_ImportButton_ShowModelDailogs"}
                Assert.Contains(fn, js)
            Next
            Assert.Contains(asm.GetCustomAttributes(GetType(WebResourceAttribute), False), Function(a) CType(a, WebResourceAttribute).WebResource = "Belneren.Web.Verify.js")
        End Sub

        ' Choosing "this week" gives the server range Monday to Sunday of the current week.
        <Fact>
        Public Sub ThisWeekRunsFromMondayToSundayOfTheCurrentWeek()
            Const PeriodPage As String = "Belneren.Tests.UI.DatePeriodPage, Belneren.Tests.VB"
            Dim html As String = GridSite.Host.Request(PeriodPage, "UI/DatePeriod.aspx", Nothing)
            html = GridSite.Host.Request(PeriodPage, "UI/DatePeriod.aspx", GridSite.PostBack(html, "period=03"))
            Dim monday As Date = Date.Today
            Do While monday.DayOfWeek <> DayOfWeek.Monday
                monday = monday.AddDays(-1)
            Loop
            Assert.Contains("<pre id=""range"">" & monday.ToString("yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture) & "-" & monday.AddDays(6).ToString("yyyy/MM/dd", System.Globalization.CultureInfo.InvariantCulture) & "</pre>", html)
        End Sub

        ' A message holding a bare line feed reaches the alert escaped, so its script still parses.
        <Fact>
        Public Sub MessageWithALineFeedKeepsItsScriptOnOneLine()
            Dim html As String = GridSite.Host.Request("Belneren.Tests.UI.MessagePage, Belneren.Tests.VB", "UI/Message.aspx", Nothing)
            Assert.DoesNotContain("EXCEPTION", html)
            Assert.Contains("=""first line\nsecond line""", html)
        End Sub

    End Class
End Namespace
