Imports System.Collections.Specialized
Imports System.IO
Imports System.Web.UI
Imports Belneren.Web
Imports Belneren.Web.UI.WebControls
Imports Belneren.Web.UI.HtmlControls
Imports Xunit

Namespace UI
    ' The lists bound from queries on the database, made once before the tests of the class run:
    ' outside a site Mono turns ConfigurationManager.AppSettings to its machine configuration as soon
    ' as a page is made or a style rendered, and the data layer reads DatabaseType and ConnectString there.
    Public Class BoundLists
        Public ReadOnly Codes As New iDropDownList
        Public ReadOnly Unknown As New iDropDownList
        Public ReadOnly Dates As New iDropDownList
        Public ReadOnly Money As New iListBox

        Public Sub New()
            Codes.DataBind("select name, code from (values ('Cash','01'),('Bank','02')) t(name, code) order by code", True, iItemType.Select, "02")
            Unknown.DataBind("select name, code from (values ('Cash','01')) t(name, code)", False, iItemType.None, "99")
            Dates.DataBind("select d, k from (values (date '2024-01-05', 'a')) t(d, k)", False, iItemType.ItemIsDate)
            Money.DataBind("select m, k from (values (1234.5, 'a')) t(m, k)", False, iItemType.ItemIsMoney)
        End Sub
    End Class

    Public Class InputControlsTests
        Implements IClassFixture(Of BoundLists)

        Private ReadOnly Lists As BoundLists

        Public Sub New(ByVal lists As BoundLists)
            Me.Lists = lists
        End Sub

        ' What the browser posts for a control, handed to it as the page does before Load.
        Private Shared Function Post(ByVal ctl As Control, ByVal ParamArray pairs() As String) As Boolean
            Dim form As New NameValueCollection
            For i As Integer = 0 To pairs.Length - 1 Step 2
                form.Add(pairs(i), pairs(i + 1))
            Next
            Return CType(ctl, IPostBackDataHandler).LoadPostData(ctl.UniqueID, form)
        End Function

        ' The HTML of a control outside a page (its ids are its IDs).
        Private Shared Function Html(ByVal ctl As Control) As String
            ctl.ClientIDMode = ClientIDMode.Static
            Dim sw As New StringWriter
            ctl.RenderControl(New HtmlTextWriter(sw))
            Return sw.ToString
        End Function

        ' A list bound from a query on the database: the blank first item, the first column as text and
        ' the second as value, then the given value selected; a value no row has selects none.
        <Fact>
        Public Sub DropDownListDataBindGivesBlankItemAndRowsOfTheQuery()
            Dim ddl As iDropDownList = Lists.Codes
            Assert.Equal(3, ddl.Items.Count)
            Assert.Equal("", ddl.Items(0).Text)
            Assert.Equal("", ddl.Items(0).Value)
            Assert.Equal("Cash", ddl.Items(1).Text)
            Assert.Equal("01", ddl.Items(1).Value)
            Assert.Equal("02", ddl.iValue)
            Assert.Equal(1, Lists.Unknown.Items.Count)
            Assert.False(Lists.Unknown.Items(0).Selected)
        End Sub

        ' The item type decides the format of the texts: dates as yyyy/MM/dd, money with two decimals.
        <Fact>
        Public Sub DataBindShowsTextsInTheFormatOfTheItemType()
            Assert.Equal("2024/01/05", Lists.Dates.Items(0).Text)
            Assert.Equal("1234.50", Lists.Money.Items(0).Text)
        End Sub

        ' After a postback each input kind gives back as iValue what the browser posted.
        <Fact>
        Public Sub TextInputsReadBackPostedValues()
            Dim tb As New iTextBox : tb.ID = "name"
            Assert.True(Post(tb, "name", "Alice"))
            Assert.Equal("Alice", tb.iValue)

            Dim num As New iTextBoxNumeric : num.ID = "amt"
            Post(num, "amt", "1,234.50")
            Assert.Equal("1234.50", num.iValue)

            Dim dt As New iTextBoxDate : dt.ID = "indate"
            Post(dt, "indate", "2024/02/29")
            Assert.Equal("2024/02/29", dt.iValue)

            Dim hidden As New iHtmlInputHidden : hidden.ID = "compid"
            Post(hidden, "compid", "01")
            Assert.Equal("01", hidden.iValue)

            Dim sd As New iSelectDate : sd.ID = "begdate"
            Assert.True(Post(sd, "begdate", "2024/03/01"))
            Assert.Equal("2024/03/01", sd.iValue)

            Dim sf As New iDropDownInput : sf.ID = "custid"
            Assert.True(Post(sf, "custid", "C01", "custid_Text", "ACME"))
            Assert.Equal("C01", sf.iValue)
            Assert.Equal("ACME", sf.Text)
        End Sub

        <Fact>
        Public Sub ChoiceInputsReadBackPostedValues()
            Dim cb As New iCheckBox : cb.ID = "isok" : cb.ValueType = iValueType.YN
            Post(cb, "isok", "on")
            Assert.Equal("Y", cb.iValue)
            Post(cb)
            Assert.Equal("N", cb.iValue)

            Dim ddl As New iDropDownList : ddl.ID = "kind"
            ddl.DataBind(Rows(), True)
            Post(ddl, "kind", "02")
            Assert.Equal("02", ddl.iValue)

            Dim lb As New iListBox : lb.ID = "kinds" : lb.SelectionMode = System.Web.UI.WebControls.ListSelectionMode.Multiple
            lb.DataBind(Rows(), False)
            Post(lb, "kinds", "01", "kinds", "02")
            Assert.Equal("01,02", lb.iValue)
            Assert.Equal("Cash,Bank", lb.SelectedText)

            Dim rb As New iRadioButtonList : rb.ID = "pay"
            rb.DataBind(Rows())
            Post(rb, "pay", "02")
            Assert.Equal("02", rb.iValue)
        End Sub

        Private Shared Function Rows() As DataView
            Dim t As New DataTable
            t.Columns.Add("name") : t.Columns.Add("code")
            t.Rows.Add("Cash", "01") : t.Rows.Add("Bank", "02")
            Return t.DefaultView
        End Function

        ' A key control the data process made read-only renders read-only; a read-only date keeps
        ' its value whatever is posted.
        <Fact>
        Public Sub ReadOnlyControlsRenderReadOnlyAndIgnoreThePost()
            Dim tb As New iTextBox : tb.ID = "compid" : tb.iValue = "01"
            CType(tb, iWebControl).ReadOnly = True
            Dim markup As String = Html(tb)
            Assert.Contains("readonly=""readonly""", markup.ToLower)
            If Belneren.Web.Utility.SystemSettings.ReadOnlyColorString <> "" Then Assert.Contains("background-color:" & Belneren.Web.Utility.SystemSettings.ReadOnlyColorString, markup)

            Dim ddl As New iDropDownList : ddl.ID = "kind"
            ddl.DataBind(Rows(), False)
            ddl.ReadOnly = True
            Assert.Contains("disabled=""disabled""", Html(ddl))

            Dim sd As New iSelectDate : sd.ID = "begdate" : sd.iValue = "2024/01/01" : sd.ReadOnly = True
            Assert.Contains("readonly=""readonly""", Html(sd).ToLower)
            Assert.False(Post(sd, "begdate", "2024/12/31"))
        End Sub

        ' Numeric and date boxes register their client check, which refuses what is not a number or a
        ' date before the form is posted; a plain text box registers none.
        <Fact>
        Public Sub NumericAndDateBoxesRegisterTheirClientCheck()
            Dim page As New Page
            page.ClientIDMode = ClientIDMode.AutoID
            Dim num As New iTextBoxNumeric : num.ID = "amt"
            Dim dt As New iTextBoxMonth : dt.ID = "yymm"
            Dim tb As New iTextBox : tb.ID = "memo" : tb.AllowNull = False
            page.Controls.Add(num) : page.Controls.Add(dt) : page.Controls.Add(tb)
            num.RegisterScript() : dt.RegisterScript() : tb.RegisterScript()
            Assert.True(page.ClientScript.IsStartupScriptRegistered(page.GetType, "amt_Verify"))
            Assert.True(page.ClientScript.IsStartupScriptRegistered(page.GetType, "yymm_Verify"))
            Assert.False(page.ClientScript.IsStartupScriptRegistered(page.GetType, "memo_Verify"))
            Assert.True(page.ClientScript.IsStartupScriptRegistered(page.GetType, "memo_AllowNull"))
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

    End Class
End Namespace
