' A user control that holds a page's toolbar (query, print, save, help and four paging buttons), a
' printer chooser and a message label. It also records which button was last clicked. On the first
' request it asks iUserRightFunctions for a permission string, keeps it in ViewState("_arg") and
' applies it through do_btndis; every postback re-applies the stored string. ProgID and btnEnable
' must be set before Load runs, because the first-request permission call reads both. The
' clicked-button text is carried through ViewState("prebtnid") and decoded into ButtionID by
' prebtnid and btnid.
Imports System.Web.UI.WebControls
Imports Belneren.Web.UI.WebControls
''' <summary>
'''    Summary of btnhandler.
''' </summary>
Public MustInherit Class btnhandler
    Inherits System.Web.UI.UserControl

    'Variables
    Protected ls_btndis As String
    ''' <summary>
    ''' Holds the value given to btnEnable. It is only read by SetUserRight on the first request, so
    ''' a value assigned on a postback has no effect.
    ''' </summary>
    Private _btndis As String
    Public Property btnclickText() As String
        Get
            Return buttonclick.Text
        End Get
        Set(ByVal Value As String)
            buttonclick.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Decodes the text stored by Page_Load into a ButtionID. Any unlisted text, and a missing
    ''' entry, gives ButtionID.None.
    ''' </summary>
    Public ReadOnly Property prebtnid() As ButtionID
        Get
            Select Case ViewState("prebtnid")
                Case "qry"
                    Return ButtionID.Query
                Case "print"
                    Return ButtionID.Print
                Case "email"
                    Return ButtionID.Email
                Case "fax"
                    Return ButtionID.Fax
                Case "save"
                    Return ButtionID.Save
                Case "firstpage"
                    Return ButtionID.FirstPage
                Case "previouspage"
                    Return ButtionID.PreviousPage
                Case "nextpage"
                    Return ButtionID.NextPage
                Case "lastpage"
                    Return ButtionID.LastPage
                Case Else
                    Return ButtionID.None
            End Select
        End Get
    End Property
    ''' <summary>
    ''' Reads the same ViewState("prebtnid") key with the same mapping, so it always returns the
    ''' same value as prebtnid.
    ''' </summary>
    Public ReadOnly Property btnid() As ButtionID
        Get
            Select Case ViewState("prebtnid")
                Case "qry"
                    Return ButtionID.Query
                Case "print"
                    Return ButtionID.Print
                Case "email"
                    Return ButtionID.Email
                Case "fax"
                    Return ButtionID.Fax
                Case "save"
                    Return ButtionID.Save
                Case "firstpage"
                    Return ButtionID.FirstPage
                Case "previouspage"
                    Return ButtionID.PreviousPage
                Case "nextpage"
                    Return ButtionID.NextPage
                Case "lastpage"
                    Return ButtionID.LastPage
                Case Else
                    Return ButtionID.None
            End Select
        End Get
    End Property
    Public WriteOnly Property MsgBox() As String
        Set(ByVal Value As String)
            msg1.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Shows or hides all four paging buttons together. This is separate from their Enabled state,
    ''' which do_btndis sets.
    ''' </summary>
    Public WriteOnly Property TurnPageButton() As Boolean
        Set(ByVal Value As Boolean)
            If Value = True Then
                btnFirstPage.Visible = True
                btnPrevPage.Visible = True
                btnNextPage.Visible = True
                btnLastPage.Visible = True
            Else
                btnFirstPage.Visible = False
                btnPrevPage.Visible = False
                btnNextPage.Visible = False
                btnLastPage.Visible = False
            End If
        End Set
    End Property
    Public Property ProgID() As String
        Get
            Return ViewState("ProgID")
        End Get
        Set(ByVal Value As String)
            ViewState("ProgID") = Value
        End Set
    End Property
    Public ReadOnly Property ProjectId() As String
        Get
            ' In VB a missing ViewState entry (Nothing) compares equal to "", so the lookup runs
            ' once and the result is cached for later postbacks.
            If ViewState("pid") = "" Then
                ViewState("pid") = ModularService.GetPid(ProgID)
            End If
            Return ViewState("pid")
        End Get
    End Property

#Region " Web Form Designer Generated Code "

    'This call is required by the Web Form Designer.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

    End Sub

    Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
        'CODEGEN: This method call is required by the Web Form Designer
        'Do not modify it using the code editor.
        InitializeComponent()
    End Sub

#End Region
    '2004.5.6 system right handle buttons.(has to seperate with btnid and button click event square code.)
    Public WriteOnly Property btnEnable() As Object
        Set(ByVal Value As Object)
            _btndis = Value
        End Set
    End Property

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'control the print.(asp vbs code will not check the svr side condition)

        If Not IsPostBack Then
            ' Must run before the printer list is built and only on the first request. Its result
            ' is cached in ViewState("_arg") for the postback branch.
            SetUserRight()
            Dim pName As String
            Dim MyPrintDoc As System.Drawing.Printing.PrintDocument
            MyPrintDoc = New System.Drawing.Printing.PrintDocument()
            Dim nListItem As ListItem
            nListItem = New ListItem
            ' The first entry has an empty Value, so selecting it means no named printer is
            ' chosen.
            nListItem.Text = "默认打印机"
            nListItem.Value = ""
            chooseprinter.Items.Add(nListItem)
            ' Lists printers installed on the machine running this code, not on the browser's
            ' machine. Setting PrinterName on the one PrintDocument lets IsDefaultPrinter test
            ' each name in turn, and the default one becomes the selected item.
            For Each pName In System.Drawing.Printing.PrinterSettings.InstalledPrinters
                MyPrintDoc.PrinterSettings.PrinterName = pName
                chooseprinter.Items.Add(pName)
                If MyPrintDoc.PrinterSettings.IsDefaultPrinter = True Then
                    chooseprinter.iValue = pName
                End If
            Next
        Else
            ' Server-side Enabled flags and the registered help script are set again on every
            ' postback, using the string saved on the first request.
            do_btndis(ViewState("_arg"))
        End If

        ' A non-empty click text is moved into ViewState and then cleared. This way prebtnid keeps
        ' the last click across later posts that carry no new text.
        If buttonclick.Text <> "" Then
            ViewState("prebtnid") = buttonclick.Text
        End If
        buttonclick.Text = ""
    End Sub

    Private Sub SetUserRight()

        Dim objmodular As New iUserRightFunctions
        Dim ls_arg As String

        ' Passes the current user, ProgID and the btnEnable value. The returned string is the
        ' per-position enable mask that do_btndis reads.
        ls_arg = objmodular.SetUserRight("btnhandler", Belneren.Web.Business.Business.Userid, ProgID, _btndis, ProgID)
        ViewState("_arg") = ls_arg
        do_btndis(ls_arg)

    End Sub

    ''' <summary>
    ''' Each character position switches one control: 1 query, 2 print, 3 save, 4 help, 5 first, 6
    ''' previous, 7 next, 8 last. Only "0" disables a control. Mid returns "" past the end, so a
    ''' short string enables the rest; for example "101" disables print only.
    ''' </summary>
    Protected Sub do_btndis(ByVal indisstr As String)
        If Mid(indisstr, 1, 1) = "0" Then
            btnquery.Enabled = False
        Else
            btnquery.Enabled = True
        End If
        If Mid(indisstr, 2, 1) = "0" Then
            btnprt.Enabled = False
        Else
            btnprt.Enabled = True
        End If

        If Mid(indisstr, 3, 1) = "0" Then
            btnsave.Enabled = False
        Else
            btnsave.Enabled = True
        End If
        ' The help button is switched in the browser by a startup script. Registering under a
        ' fixed key means only one such script is emitted per page.
        Dim str As String = "<script language='javascript'>" & vbCrLf
        If Mid(indisstr, 4, 1) = "0" Then
            str = str & "document.all.btnhelp.disabled=true;" & vbCrLf
        Else
            str = str & "document.all.btnhelp.disabled=false;" & vbCrLf
        End If
        str = str & "</script>" & vbCrLf
        Page.RegisterStartupScript("btnButtonsControl", str)

        If Mid(indisstr, 5, 1) = "0" Then
            btnFirstPage.Enabled = False
        Else
            btnFirstPage.Enabled = True
        End If

        If Mid(indisstr, 6, 1) = "0" Then
            btnPrevPage.Enabled = False
        Else
            btnPrevPage.Enabled = True
        End If

        If Mid(indisstr, 7, 1) = "0" Then
            btnNextPage.Enabled = False
        Else
            btnNextPage.Enabled = True
        End If

        If Mid(indisstr, 8, 1) = "0" Then
            btnLastPage.Enabled = False
        Else
            btnLastPage.Enabled = True
        End If
    End Sub
End Class
