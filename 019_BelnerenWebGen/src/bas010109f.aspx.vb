' Code-behind of the bas010109f edit page. The btnbf control supplies the data schema name, the
' page mode and the pressed button, and the page passes Panel1 and that schema to XmlDB's
' db_Query, db_Insert, db_Update or db_Delete. A first request fills the panel from the query
' string unless npg is "newload". A postback saves by insert or update depending on the mode, or
' deletes on ConfirmDel.
Imports Belneren.Web.Modular

Public Class bas010109f
    Inherits System.Web.UI.Page

    Private Sub InitializeComponent()

    End Sub

    Protected Sub page_Init(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.Init
        InitializeComponent()
    End Sub

    Protected Sub page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim btn As btnbf = btnhandle1
        Dim BelnerenXmlDB As New XmlDB
        If Not Page.IsPostBack Then
            ' Set only on the first request; the postback branch reads btn.DataSchema without
            ' setting it.
            btn.DataSchema = "bas010109f"
            If Request.QueryString("npg") <> "newload" Then
                BelnerenXmlDB.db_Query(Panel1, btn.DataSchema, Request.QueryString)
                '信息提示
                btn.MsgBox(Belneren.Web.Message.iMessage.GetMessage("0021", ""), PageMode.Edit, "")
            End If
        Else
            Select Case btn.btnid
                Case ButtionID.Save
                    ' A successful insert passes PageMode.Edit to MsgBox, and a failed one
                    ' PageMode.Add. A mode other than Add or Edit does nothing on Save.
                    If btn.PGmode = PageMode.Add Then
                        Dim errmsg As Exception
                        Try
                            BelnerenXmlDB.db_Insert(Panel1, btn.DataSchema)
                            '信息提示
                            btn.MsgBox(Belneren.Web.Message.iMessage.GetMessage("0015", ""), PageMode.Edit, "")
                        Catch errmsg
                            btn.MsgBox(errmsg.Message, PageMode.Add, "")
                        End Try
                    Else
                        If btn.PGmode = PageMode.Edit Then
                            Dim errmsg As Exception
                            Try
                                BelnerenXmlDB.db_Update(Panel1, btn.DataSchema)
                                '信息提示
                                btn.MsgBox(Belneren.Web.Message.iMessage.GetMessage("0015", ""), PageMode.Edit, "")
                            Catch errmsg
                                btn.MsgBox(errmsg.Message, PageMode.Edit, "")
                            End Try
                        End If
                    End If
                Case ButtionID.ConfirmDel
                    Dim errmsg As Exception
                    Try
                        BelnerenXmlDB.db_Delete(Panel1, btn.DataSchema)
                        ' Reloading with npg=newload makes the fresh page skip db_Query, so the
                        ' deleted record is not looked up again.
                        Server.Transfer(btn.DataSchema & ".aspx?npg=newload")
                    Catch ex As System.Threading.ThreadAbortException
                        ' The transfer ends the request by aborting its thread: the delete went through.
                        Throw
                    Catch errmsg
                        btn.MsgBox(errmsg.Message, PageMode.Edit, "")
                    End Try
            End Select
        End If
    End Sub

End Class
