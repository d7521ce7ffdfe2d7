Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports System.Web.Script.Serialization
Imports Belneren.Web.DataAccess

Namespace UI.WebControls
    ''' <summary>
    ''' 按鈕佈局: which row buttons the edit grid shows above its rows, and their captions.
    ''' </summary>
    Public Class ButtonItemLayOut
        Public AllowAddNew As Boolean = False
        Public AddButtonText As String = "New"
        Public AllowDelete As Boolean = False
        Public DelButtonText As String = "Delete"
        Public AllowSaveData As Boolean = False
        Public SaveButtonText As String = "Save"
    End Class

    ''' <summary>
    ''' 腳本事件: client calls made by the add and delete buttons, e.g. "iEditGridView_AddNewRow()".
    ''' </summary>
    Public Class ScriptEvents
        Public AddNewRowHandler As String = "iEditGridView_AddNewRow()"
        Public DeleteRowHandler As String = "iEditGridView_DeleteRow()"
    End Class

    ''' <summary>
    ''' 單身編輯表格: the page binds the detail rows (a hidden row with RowState "RowState.Add" when
    ''' there are none); rows are added, edited and deleted on the client, and every change is kept in
    ''' the hidden field ClientID_Data (rows with their RowState and the iValue of each ColumnName
    ''' cell). GetDataTable reads them back on the postback as a DataTable of TableName with
    ''' Added/Modified/Deleted rows, the parent keys taken from iEditGridView_ParentRequest
    ''' (controls fid_ParentKey, else the head control fid); SaveData writes them.
    ''' Column 0 is the delete tick column.
    ''' </summary>
    <ToolboxData("<{0}:iEditGridView runat=server></{0}:iEditGridView>")> _
    Public Class iEditGridView
        Inherits iGridView
        Implements IPostBackEventHandler

        Private _ButtonItemLayOut As New ButtonItemLayOut
        Private _ScriptEvents As New ScriptEvents

        Public ReadOnly Property ButtonItemLayOut() As ButtonItemLayOut
            Get
                Return _ButtonItemLayOut
            End Get
        End Property

        Public ReadOnly Property ScriptEvents() As ScriptEvents
            Get
                Return _ScriptEvents
            End Get
        End Property

        <Category("Belneren")> _
        Public Property DataSchema() As String
            Get
                Return ViewState("_DataSchema")
            End Get
            Set(ByVal value As String)
                ViewState("_DataSchema") = value
            End Set
        End Property

        ''' <summary>
        ''' Detail table; unset, the table of DataSchema.
        ''' </summary>
        <Category("Belneren")> _
        Public Property TableName() As String
            Get
                If ViewState("_TableName") Is Nothing OrElse ViewState("_TableName") = "" Then
                    If DataSchema <> "" Then Return ModularService.GetTableName(DataSchema)
                    Return ""
                End If
                Return ViewState("_TableName")
            End Get
            Set(ByVal value As String)
                ViewState("_TableName") = value
            End Set
        End Property

        Protected Overrides Sub OnInit(ByVal e As EventArgs)
            ' The delete tick column goes first, before the columns of the markup or of Hdb.
            Dim del As New TemplateField
            del.ItemTemplate = New DeleteBoxTemplate
            del.ItemStyle.HorizontalAlign = HorizontalAlign.Center
            Columns.Insert(0, del)
            MyBase.OnInit(e)
        End Sub

        Private Class DeleteBoxTemplate
            Implements ITemplate
            Public Sub InstantiateIn(ByVal container As Control) Implements ITemplate.InstantiateIn
                container.Controls.Add(New LiteralControl("<input type='checkbox' iDelete='1' />"))
            End Sub
        End Class

        Private _Registered As Boolean = False

        ''' <summary>
        ''' Queues the client script and the columns' settings (ReadOnly, isPrimaryKey ...) and sends
        ''' them; pages call it after binding, with iUpdatePanel set when the grid is in one.
        ''' </summary>
        Public Overrides Sub RegisterScript()
            RegisterClientScriptBlock("iEditGridView_Script", "<script type='text/javascript'>" & vbCrLf & ClientScriptText & "</script>" & vbCrLf)
            Dim cols As String = ""
            For Each f As DataControlField In Columns
                If TypeOf f Is iBoundField Then cols &= IIf(cols = "", "", ",") & CType(f, iBoundField).ColumnJasonString
            Next
            RegisterStartupScript(ClientID & "_Columns", "<script type='text/javascript'>iEditGridView_Columns['" & ClientID & "']=[" & cols & "];iEditGridView_Init('" & ClientID & "');</script>" & vbCrLf)
            MyBase.RegisterScript()
            _Registered = True
        End Sub

        Protected Overrides Sub OnPreRender(ByVal e As EventArgs)
            MyBase.OnPreRender(e)
            If Not _Registered Then RegisterScript()
        End Sub

        Protected Overrides Sub Render(ByVal writer As HtmlTextWriter)
            Dim b As ButtonItemLayOut = ButtonItemLayOut
            If b.AllowAddNew Or b.AllowDelete Or b.AllowSaveData Then
                writer.Write("<div>")
                If b.AllowAddNew Then writer.Write(ButtonHtml(b.AddButtonText, ScriptEvents.AddNewRowHandler))
                If b.AllowDelete Then writer.Write(ButtonHtml(b.DelButtonText, ScriptEvents.DeleteRowHandler))
                If b.AllowSaveData Then writer.Write(ButtonHtml(b.SaveButtonText, Page.ClientScript.GetPostBackEventReference(Me, "Save")))
                writer.Write("</div>")
            End If
            MyBase.Render(writer)
            ' The client's changes stay in the field across postbacks until SaveData has written them.
            Dim data As String = IIf(_Saved, "", Page.Request.Form(UniqueID & "_Data"))
            writer.Write("<input type='hidden' id='" & ClientID & "_Data' name='" & UniqueID & "_Data' value='" & HttpUtility.HtmlAttributeEncode(data) & "' />")
        End Sub

        Private Function ButtonHtml(ByVal text As String, ByVal handler As String) As String
            Return "<input type='button' value='" & HttpUtility.HtmlAttributeEncode(text) & "' onclick=""iEditGridView_Current='" & ClientID & "';" & HttpUtility.HtmlAttributeEncode(handler) & ";"" />"
        End Function

        Public Sub RaisePostBackEvent(ByVal eventArgument As String) Implements IPostBackEventHandler.RaisePostBackEvent
            If eventArgument = "Save" Then SaveData()
        End Sub

        ''' <summary>
        ''' The rows changed on the client in this postback: Added, Modified and Deleted rows of a
        ''' table named TableName, one column per iBoundField (ColumnName).
        ''' </summary>
        Public Function GetDataTable() As DataTable
            Dim dt As New DataTable(TableName)
            For Each f As DataControlField In Columns
                If TypeOf f Is iBoundField AndAlso CType(f, iBoundField).ColumnName <> "" Then
                    If Not dt.Columns.Contains(CType(f, iBoundField).ColumnName) Then dt.Columns.Add(CType(f, iBoundField).ColumnName, GetType(String))
                End If
            Next
            Dim keys As NameValueCollection = ParentKeys()
            For Each k As String In keys.AllKeys
                If Not dt.Columns.Contains(k) Then dt.Columns.Add(k, GetType(String))
            Next
            Dim posted As String = Page.Request.Form(UniqueID & "_Data")
            If posted = "" Then Return dt
            Dim rows As Object() = New JavaScriptSerializer().DeserializeObject(posted)
            For Each item As Dictionary(Of String, Object) In rows
                Dim values As Dictionary(Of String, Object) = item("Values")
                Dim row As DataRow = dt.NewRow
                For Each v As KeyValuePair(Of String, Object) In values
                    If Not dt.Columns.Contains(v.Key) Then dt.Columns.Add(v.Key, GetType(String))
                    row(v.Key) = IIf(v.Value Is Nothing, "", v.Value)
                Next
                Dim state As String = item("RowState")
                For Each k As String In keys.AllKeys
                    row(k) = keys(k)
                Next
                dt.Rows.Add(row)
                Select Case state
                    Case "RowState.Edit"
                        row.AcceptChanges()
                        row.SetModified()
                    Case "RowState.Delete"
                        row.AcceptChanges()
                        row.Delete()
                End Select
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Head keys for the detail rows: each fid_ParentKey control of iEditGridView_ParentRequest
        ''' (Hdb names the field in its iField attribute); an empty one takes the head control fid.
        ''' </summary>
        Private Function ParentKeys() As NameValueCollection
            Dim keys As New NameValueCollection
            Dim parent As Control = NamingContainer.FindControl("iEditGridView_ParentRequest")
            If parent Is Nothing Then Return keys
            For Each c As Control In parent.Controls
                If TypeOf c Is iWebControl AndAlso Not c.ID Is Nothing AndAlso c.ID.EndsWith("_ParentKey") Then
                    Dim field As String = c.ID.Substring(0, c.ID.Length - "_ParentKey".Length)
                    If TypeOf c Is WebControl AndAlso CType(c, WebControl).Attributes("iField") <> "" Then field = CType(c, WebControl).Attributes("iField")
                    Dim value As String = CType(c, iWebControl).iValue
                    If value = "" Then
                        Dim head As Control = NamingContainer.FindControl(field)
                        If TypeOf head Is iWebControl Then value = CType(head, iWebControl).iValue
                    End If
                    keys(field) = value
                End If
            Next
            Return keys
        End Function

        ''' <summary>
        ''' Writes the rows of GetDataTable: deleted rows by the table's key, added and edited rows
        ''' through the data process (key delete + insert per row).
        ''' </summary>
        Public Sub SaveData()
            Dim dt As DataTable = GetDataTable()
            If dt.Rows.Count = 0 Then Return
            Dim proc As BaseDataProcess = DbSelector.GetDbProcess()
            Dim db As BaseDataProvider = DbSelector.GetDbClass()
            Dim schema As DataTable = db.GetDataTableSchemaOnly(dt.TableName)
            db.Disconnect()
            db.Dispose()
            For Each row As DataRow In dt.Rows
                If row.RowState = DataRowState.Deleted Then
                    ' Only by the whole key: a line without one of its key columns is not deleted.
                    Dim where As New NameValueCollection
                    For Each k As DataColumn In schema.PrimaryKey
                        If dt.Columns.Contains(k.ColumnName) Then where(k.ColumnName) = Convert.ToString(row(k.ColumnName, DataRowVersion.Original))
                    Next
                    If where.Count = schema.PrimaryKey.Length And where.Count > 0 Then proc.NV_Delete(where, dt.TableName)
                End If
            Next
            proc.DB_SaveDataTable(dt, dt.TableName)
            _Saved = True
        End Sub

        Private _Saved As Boolean = False

        ''' <summary>
        ''' Saves the lines of every edit grid under container (a form toolbar's page after its head
        ''' record is written).
        ''' </summary>
        Public Shared Sub SaveAll(ByVal container As Control)
            For Each c As Control In container.Controls
                If TypeOf c Is iEditGridView Then
                    CType(c, iEditGridView).SaveData()
                ElseIf c.HasControls Then
                    SaveAll(c)
                End If
            Next
        End Sub

        Private Const ClientScriptText As String = _
            "var iEditGridView_Current='';var iEditGridView_Columns={};" & vbCrLf & _
            "function iEditGridView_Cells(r){var a=[];for(var j=0;j<r.cells.length;j++){if(r.cells[j].getAttribute('ColumnName'))a.push(r.cells[j]);}return a;}" & vbCrLf & _
            "function iEditGridView_Column(id,n){var c=iEditGridView_Columns[id]||[];for(var i=0;i<c.length;i++){if(c[i].ColumnName==n)return c[i];}return null;}" & vbCrLf & _
            "function iEditGridView_Keep(id){var t=document.getElementById(id),o=[];for(var i=0;i<t.rows.length;i++){var r=t.rows[i],s=r.getAttribute('RowState');" & _
            "if(!s||(s=='RowState.Add'&&r.style.display=='none'))continue;var v={},c=iEditGridView_Cells(r);for(var j=0;j<c.length;j++){v[c[j].getAttribute('ColumnName')]=c[j].getAttribute('iValue')||'';}" & _
            "o.push({RowState:s,Values:v});}document.getElementById(id+'_Data').value=JSON.stringify(o);}" & vbCrLf & _
            "function iEditGridView_Editable(id,r){var c=iEditGridView_Cells(r);for(var j=0;j<c.length;j++){var col=iEditGridView_Column(id,c[j].getAttribute('ColumnName'));" & _
            "if(col&&(col.ReadOnly=='True'||col.ControlType=='ScriptButton'||col.ControlType=='CheckBox'||(col.isPrimaryKey=='1'&&r.getAttribute('RowState')!='RowState.Add')))continue;c[j].contentEditable='true';" & _
            "c[j].oninput=function(){this.setAttribute('iValue',this.innerText);this.setAttribute('iText',this.innerText);var p=this.parentNode;" & _
            "if(p.getAttribute('RowState')!='RowState.Add')p.setAttribute('RowState','RowState.Edit');iEditGridView_Keep(id);};}}" & vbCrLf & _
            "function iEditGridView_Init(id){var t=document.getElementById(id);if(!t)return;for(var i=0;i<t.rows.length;i++){if(iEditGridView_Cells(t.rows[i]).length)iEditGridView_Editable(id,t.rows[i]);}}" & vbCrLf & _
            "function iEditGridView_AddNewRow(){var id=iEditGridView_Current,t=document.getElementById(id),tpl=null;" & _
            "for(var i=0;i<t.rows.length;i++){if(iEditGridView_Cells(t.rows[i]).length){tpl=t.rows[i];break;}}if(!tpl)return;" & _
            "var r=tpl.cloneNode(true);r.setAttribute('RowState','RowState.Add');r.style.display='';var c=iEditGridView_Cells(r);" & _
            "for(var j=0;j<c.length;j++){var col=iEditGridView_Column(id,c[j].getAttribute('ColumnName'));var d=(col&&(col.DefaultFrom=='fq'||col.DefaultFrom=='rw'))?col.DefaultValue:'';" & _
            "c[j].setAttribute('iValue',d);c[j].setAttribute('iText',d);c[j].innerText=d;}" & _
            "var b=r.getElementsByTagName('input');for(var k=0;k<b.length;k++){if(b[k].getAttribute('iDelete'))b[k].checked=false;}" & _
            "tpl.parentNode.appendChild(r);iEditGridView_Editable(id,r);iEditGridView_Keep(id);}" & vbCrLf & _
            "function iEditGridView_DeleteRow(){var id=iEditGridView_Current,t=document.getElementById(id);for(var i=0;i<t.rows.length;i++){var r=t.rows[i],b=r.getElementsByTagName('input');" & _
            "for(var k=0;k<b.length;k++){if(b[k].getAttribute('iDelete')&&b[k].checked){if(r.getAttribute('RowState')=='RowState.Add'){r.removeAttribute('RowState');}else{r.setAttribute('RowState','RowState.Delete');}r.style.display='none';b[k].checked=false;}}}" & _
            "iEditGridView_Keep(id);}" & vbCrLf
    End Class
End Namespace
