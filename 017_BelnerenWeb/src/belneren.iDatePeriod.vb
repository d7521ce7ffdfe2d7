' Builds a drop-down of preset date ranges, each option carrying its start and end dates as
' iValueStart and iValueEnd attributes computed in the constructor. On every Load a startup script
' is registered that, on the client, copies the chosen option's pair into the two inputs whose IDs
' are IdStart and IdEnd. A server-side selection change recomputes the same pair into the
' iValueStart and iValueEnd view-state properties, using the selected value as the range code.
Imports System.ComponentModel
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Belneren.Web.Utility

''' <summary>
''' 日期範圍下拉菜單控件
''' </summary>
Public Class iDatePeriod
    Inherits Belneren.Web.UI.WebControls.iDropDownList

    ''' <summary>
    ''' 起始值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Belneren")> _
    <Description("設置或獲取該控件的开始Value")> _
    <Browsable(True)> _
    Public Property iValueStart() As String
        Get
            ' An unset value reads as String.Empty, so a cleared range and one never chosen look
            ' the same.
            If ViewState("iValueStart") Is Nothing = False Then
                Return CStr(ViewState("iValueStart"))
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            ViewState("iValueStart") = value
        End Set
    End Property

    ''' <summary>
    ''' 结束值
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Belneren")> _
    <Description("設置或獲取該控件的结束Value")> _
    <Browsable(True)> _
    Public Property iValueEnd() As String
        Get
            If ViewState("iValueEnd") Is Nothing = False Then
                Return CStr(ViewState("iValueEnd"))
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            ViewState("iValueEnd") = value
        End Set
    End Property

    ''' <summary>
    ''' 起始日期控件Id
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Belneren")> _
    <Description("設置或獲取起始控件Id")> _
    <Browsable(True)> _
    Public Property IdStart() As String
        Get
            ' The value is placed verbatim into the client script as an element ID. It must
            ' therefore be the rendered client ID of the target input, which differs from the
            ' server ID inside naming containers.
            If ViewState("IdStart") Is Nothing = False Then
                Return CStr(ViewState("IdStart"))
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            ViewState("IdStart") = value
        End Set
    End Property

    ''' <summary>
    ''' 截止日期控件Id
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Category("Belneren")> _
    <Description("設置或獲取结束控件Id")> _
    <Browsable(True)> _
    Public Property IdEnd() As String
        Get
            If ViewState("IdEnd") Is Nothing = False Then
                Return CStr(ViewState("IdEnd"))
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            ViewState("IdEnd") = value
        End Set
    End Property

#Region "Title Description"
    Public Overrides Property Title() As String
        Get
            If ViewState("_title") Is Nothing = False Then
                Return CStr(ViewState("_title"))
            Else
                Return String.Empty
            End If
        End Get
        Set(ByVal value As String)
            ViewState("_title") = value
        End Set
    End Property
#End Region

    Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
        MyBase.Render(writer)
        ' 输出内容
    End Sub

    Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
        Dim Value As String = iValue
        ' The selected value is the range code. Codes 06 and 07 leave iValueStart and iValueEnd as
        ' they were.
        Select Case Value
            Case ""
                iValueStart = ""
                iValueEnd = ""
            Case "01"
                iValueStart = iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region)
                iValueEnd = iValueStart
            Case "02"
                iValueStart = iDateFunctions.DateAfter(iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region), -1, iDateFunctions.RegionTime.CN_Region)
                iValueEnd = iValueStart
            Case "03"
                ' On a Wednesday (DayOfWeek 3) the start is today − 2 and the end on the next
                ' line is today + 4; on a Sunday they are today − 6 and today.
                iValueStart = iDateFunctions.DateAfter(iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region), 0 - (CInt(System.DateTime.Today.DayOfWeek) + 6) Mod 7, iDateFunctions.RegionTime.CN_Region)
                ' (DayOfWeek + 6) Mod 7 counts the days since Monday, so the range runs Monday to
                ' Sunday. DayOfWeek comes from the server's local date, not from the CN_Region
                ' date.
                iValueEnd = iDateFunctions.DateAfter(iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region), 6 - (CInt(System.DateTime.Today.DayOfWeek) + 6) Mod 7, iDateFunctions.RegionTime.CN_Region)
            Case "04"
                ' Seven days inclusive: today − 6 through today.
                iValueStart = iDateFunctions.DateAfter(iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region), -6, iDateFunctions.RegionTime.CN_Region)
                iValueEnd = iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region)
            Case "05"
                iValueStart = iDateFunctions.thisMonth(iDateFunctions.RegionTime.CN_Region) & "/01"
                ' DaysInMonth is padded to two digits with Right("00" & n, 2). In a non-leap
                ' February the end is thisMonth & "/28".
                iValueEnd = iDateFunctions.thisMonth(iDateFunctions.RegionTime.CN_Region) & "/" & Right("00" & System.DateTime.DaysInMonth(DateTime.Today.Year, DateTime.Today.Month), 2)
            Case "06"
                '如果是上月，需要顯示全部。
            Case "07"
                '選擇最近12個月。
        End Select

        ' With value 99 the base OnSelectedIndexChanged is skipped.
        If iValue <> "99" Then
            MyBase.OnSelectedIndexChanged(e)
        End If

    End Sub

    Public Sub New()
        MyBase.New()
        ' Title is read before markup attributes are applied, so the view state is still empty and
        ' this first item's text is String.Empty. Its value "" maps to the case that clears both
        ' dates.
        Dim Item As ListItem = New ListItem(Me.Title, "")
        Item.Attributes.Add("iValueStart", "")
        Item.Attributes.Add("iValueEnd", "")
        Me.Items.Add(Item)
        Item = New ListItem("本日", "01")
        ' These dates are computed each time the control is constructed, that is, on each request.
        ' The client script reads them back with getAttribute.
        Item.Attributes.Add("iValueStart", iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region))
        Item.Attributes.Add("iValueEnd", iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region))
        Me.Items.Add(Item)
        Item = New ListItem("昨日", "02")
        Item.Attributes.Add("iValueStart", iDateFunctions.DateAfter(iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region), -1, iDateFunctions.RegionTime.CN_Region))
        Item.Attributes.Add("iValueEnd", iDateFunctions.DateAfter(iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region), -1, iDateFunctions.RegionTime.CN_Region))
        Me.Items.Add(Item)
        Item = New ListItem("本周", "03")
        Item.Attributes.Add("iValueStart", iDateFunctions.DateAfter(iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region), 0 - (CInt(DateTime.Today.DayOfWeek) + 6) Mod 7, iDateFunctions.RegionTime.CN_Region))
        Item.Attributes.Add("iValueEnd", iDateFunctions.DateAfter(iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region), 6 - (CInt(DateTime.Today.DayOfWeek) + 6) Mod 7, iDateFunctions.RegionTime.CN_Region))
        Me.Items.Add(Item)
        Item = New ListItem("最近七天", "04")
        Item.Attributes.Add("iValueStart", iDateFunctions.DateAfter(iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region), -6, iDateFunctions.RegionTime.CN_Region))
        Item.Attributes.Add("iValueEnd", iDateFunctions.Today(iDateFunctions.RegionTime.CN_Region))
        Me.Items.Add(Item)
        Item = New ListItem("本月", "05")
        Item.Attributes.Add("iValueStart", iDateFunctions.thisMonth(iDateFunctions.RegionTime.CN_Region) & "/01")
        Item.Attributes.Add("iValueEnd", iDateFunctions.thisMonth(iDateFunctions.RegionTime.CN_Region) & "/" & Right("00" & System.DateTime.DaysInMonth(DateTime.Today.Year, DateTime.Today.Month), 2))
        Me.Items.Add(Item)
        Item = New ListItem("上月", "06")
        With Item
            Dim lastMonth As String = iDateFunctions.MonthAdd(iDateFunctions.thisMonth(iDateFunctions.RegionTime.CN_Region), -1, iDateFunctions.RegionTime.CN_Region)
            .Attributes.Add("iValueStart", lastMonth & "/01")
            ' In March, DateAdd gives month 2, so the end day is 28 or 29 depending on the current
            ' year. In January it gives month 12, which always has 31 days, so pairing it with the
            ' current year still gives the right length.
            .Attributes.Add("iValueEnd", lastMonth & "/" & Right("00" & System.DateTime.DaysInMonth(DateTime.Today.Year, DateAdd(DateInterval.Month, -1, DateTime.Today).Month), 2))
        End With
        Me.Items.Add(Item)

    End Sub

    Private Sub iDatePeriod_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Runs on postbacks too, so the client handler is attached on every rendered page.
        subRegisterScript()
    End Sub

    Private Sub subRegisterScript()
        Dim style As String = vbCrLf
        style = style & "<script type='text/javascript'>" & vbCrLf
        ' The script calls jsbase.addEvent, so that object must already exist on the page when the
        ' startup script runs.
        style = style & "jsbase.addEvent(document.getElementById('" & Me.ClientID & "'),'onchange',iDatePeriod_" & Me.ClientID & "_onchange);" & vbCrLf
        style = style & "function iDatePeriod_" & Me.ClientID & "_onchange(){" & vbCrLf
        style = style & "      var tb=document.getElementById('" & Me.ClientID & "');" & vbCrLf
        style = style & "      var o=tb.options[tb.selectedIndex];" & vbCrLf
        style = style & "      document.getElementById('" & IdStart & "').value=o.getAttribute('iValueStart');" & vbCrLf
        style = style & "      document.getElementById('" & IdEnd & "').value=o.getAttribute('iValueEnd');" & vbCrLf
        style = style & "}" & vbCrLf
        style = style & "</script>" & vbCrLf

        ' TabIndex -1 takes the drop-down out of the keyboard tab order.
        Me.TabIndex = -1
        ' The key includes ClientID, so each iDatePeriod on a page registers its own script. A
        ' second registration with the same key and type is ignored.
        Page.ClientScript.RegisterStartupScript(GetType(String), "iDatePeriod_" & Me.ClientID & "_onchange", style)
    End Sub

End Class
