''' <summary>
''' Renders the body form by having an Hdb instance generate the form's fields into FormTable, while
''' btnhandle1 supplies the group id, the page mode and the pressed button, and shows errors. A
''' first request with npg=newload starts in Add mode, seeded from the query string. Other first
''' requests are seeded from btnhandle1.fquery(). On postback the form is rebuilt from the posted
''' values before btnhandle1.btnclick runs the pressed button's action.
''' </summary>
Public Class bodyform
    Inherits System.Web.UI.Page

#Region " Web Form 設計工具產生的程式碼 "

    '表單設計工具所需的方法呼叫。請勿使用程式碼編輯器來修改。
    '不可修改此方法的內容。
    Private Sub InitializeComponent()

    End Sub

    Protected Sub page_Init(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        '在此置入初始化網頁的使用者程式碼
        InitializeComponent()

    End Sub

#End Region

    Protected Sub page_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        With btnhandle1
            Dim genf As New Hdb
            If Not Me.IsPostBack Then
                .gid = Request.QueryString("gid")
                If Request.QueryString("npg") = "newload" Then
                    .PGmode = Belneren.Web.PageMode.Add
                    Try
                        With genf
                            .FormTable = FormTable
                            .Gid = btnhandle1.gid
                            .FormType = "bf"
                            ' The whole query string is the value source here, so keys such as gid
                            ' and npg reach GenerateFormTable as well.
                            .GenerateFormTable(Request.QueryString, btnhandle1.PGmode, True, btnhandle1.btnid)
                        End With
                    Catch ex As Exception
                        btnhandle1.Msgbox(ex.Message, Belneren.Web.PageMode.NoSet, "")
                    End Try
                Else
                    Dim _OriginalData As Collections.Specialized.NameValueCollection
                    _OriginalData = btnhandle1.fquery()
                    Try
                        With genf
                            .FormTable = FormTable
                            .Gid = btnhandle1.gid
                            .FormType = "bf"
                            ' Without original data the page falls back to Add mode over an empty
                            ' collection, so the form renders blank.
                            If _OriginalData Is Nothing Then
                                btnhandle1.PGmode = Belneren.Web.PageMode.Add
                                .GenerateFormTable(New Collections.Specialized.NameValueCollection, btnhandle1.PGmode, True, btnhandle1.btnid)
                            Else
                                .GenerateFormTable(_OriginalData, btnhandle1.PGmode, True, btnhandle1.btnid)
                            End If
                        End With
                    Catch ex As Exception
                        btnhandle1.Msgbox(ex.Message, Belneren.Web.PageMode.NoSet, "")
                    End Try
                End If
            Else
                '不是第一次執行POST動作時
                btnhandle1.FormTable = FormTable
                With genf
                    .FormTable = FormTable
                    .Gid = btnhandle1.gid
                    .FormType = "bf"
                    ' Posted values replace the query data on postback, and the third argument is
                    ' False here against True on first load.
                    .GenerateFormTable(Request.Form, btnhandle1.PGmode, False, btnhandle1.btnid)
                    btnhandle1.ValueChanged = .ValueChanged
                End With
                ' Runs only after the form is regenerated and ValueChanged is copied, so the
                ' button action sees the rebuilt fields.
                btnhandle1.btnclick()
            End If
            ' Disposed at unload: the fields' change events run HandlePostBack after Load.
            AddHandler Unload, Sub() genf.Dispose()
        End With
    End Sub

End Class
