Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports Belneren.Web.DataAccess
Imports Belneren.Web.Business
Imports Belneren.Web.Utility
Imports Belneren.Web.UI.WebControls

Partial Public Class Hdb
    Implements IDisposable

    ''' <summary>
    ''' 生成GridView的单元格
    ''' </summary>
    ''' <param name="HiddenPanel">处于编辑状态的单元格所在的容器。用于动态添加表单控件</param>
    ''' <param name="ParentRequest">隐藏控件容器</param>
    ''' <returns>生成的SQL语句</returns>
    Public Function GenerateEditGridView(ByVal HiddenPanel As Belneren.Web.UI.WebControls.iPanel, ByVal ParentRequest As Belneren.Web.UI.WebControls.iPanel, Optional ByVal _IsPostBack As Boolean = False) As String
        ' For each field of Gid, one pass builds a grid column and, for fields that are displayed
        ' and editable, an editor in HiddenPanel. It then builds the grid's query text and returns
        ' it. On a "bg" form that text is a parent-key filter; on any other form it is a template
        ' expanded from request values.
        Dim EditControl As iEditGridView
        Dim strControlID As String
        Dim drValues As DataRow()
        Dim strExtbname As String
        Dim strTitleTextClass As String
        Dim strTitleStyles As String
        Dim strDataClassName As String
        Dim strDataStyles As String
        Dim strSqlWhere As String = String.Empty
        Dim strDDLConditions As String
        Dim strDisplayType As String
        Dim strValueField As String
        Dim strAllowNull As String
        Dim strDataValueField As String
        Dim strDataTextField As String
        Dim strTableName As String
        Dim SelectSqlFilter As String = String.Empty
        Dim dtTable As DataTable
        Dim strExcludeChars As String
        Dim strExcludeType As String
        Dim DDLQueryCollection As Collections.Hashtable
        Dim DDLSqlCollection As Collections.Hashtable
        Dim DDLVFCollection As Collections.Hashtable
        Dim dbBase As Belneren.Web.DataAccess.BaseDataProvider
        Dim strTitleString As String
        Dim strTitleMsgVal As String
        Dim strTitleMsgValHead As String
        Dim blnIsDo As Boolean
        Dim strBodyKey As String
        Dim strPageType As String
        Dim strPrecision As String
        Dim strGridSeparator As String
        Dim strfieldtype As String
        Dim strcodeft As String
        Dim strischangeby As String
        Dim strIsAutoPB As String
        Dim strDefaultFrom As String
        Dim strParentField As String
        Dim strIsShow As String
        Dim strIsDisable As String
        Dim strIsBlank As String
        Dim strforproperty As String
        Dim dynaSql As String

        ' These three tables are keyed by field id. They keep each field's codeft, ddlconditions
        ' and datavalued as read before the FormType "g" overrides. The "#single" branch of the
        ' query template reads them back to decide how a drop-down field filters.
        DDLQueryCollection = New Collections.Hashtable
        DDLSqlCollection = New Collections.Hashtable
        DDLVFCollection = New Collections.Hashtable
        ' EditControl is GridView cast once, so every column added through it lands on GridView.
        EditControl = CType(GridView, Belneren.Web.UI.WebControls.iEditGridView)
        blnIsDo = False
        ' Displayed fields sort first, each group in porder. Columns.Add follows this order, so
        ' displayed columns come before hidden ones.
        drValues = iXmlProvider.SelectRecordsRunTime("apfield", Pgid, "gid='" & Gid & "'", "isdisplay desc,porder asc")
        If drValues.Length = 0 Then
            ' Only a form with no field rows at all fails here. A form whose fields are all hidden
            ' still yields columns.
            Throw New Exception("NoVisibleColumn " & Pgid & "   " & Gid)
        End If
        Dim drGridValues As DataRow
        ' The grid's query comes from qryfilter, and an empty qryfilter is built by
        ' GenerateGridSQL. Without an apmodelg record the filter stays empty.
        drGridValues = iXmlProvider.SelectSingleRecordRunTime("apmodelg", Pgid, Gid)
        If Not drGridValues Is Nothing Then
            SelectSqlFilter = drGridValues("qryfilter")
            If SelectSqlFilter = "" Then
                SelectSqlFilter = GenerateGridSQL(Gid)
            End If
        End If


        ' The schema-only table is read once and serves every field: read-only and non-null
        ' columns, primary keys and text lengths. A field that has no column in the table skips
        ' those checks.
        dbBase = Belneren.Web.DataAccess.DbSelector.GetDbClass
        strTableName = Belneren.Web.DataAccess.ModularService.GetTableName(Gid)
        EditControl.TableName = strTableName
        EditControl.DataSchema = Gid
        dtTable = dbBase.GetDataTableSchemaOnly(strTableName)
        '循环列，为列添加模板
        For Each drValue As DataRow In drValues
            strBodyKey = drValue.Item("fid")
            ' For example, Gid "g1" and fid "qty" give "g1_qty_GridViewEdit" when CodePT is "20"
            ' or "21", and "qty_GridViewEdit" otherwise. bf.ControlID and the field's editor both
            ' use this same ID.
            If CodePT = "20" Or CodePT = "21" Then  '如果是修改的时候。创建search
                strControlID = String.Format("{0}_{1}_GridViewEdit", Gid, strBodyKey)
            Else
                strControlID = String.Format("{0}_GridViewEdit", strBodyKey)
            End If
            strIsShow = drValue.Item("ishplink")
            strTitleString = iMessage.GetTitle(drValue.Item("titlekey1"), drValue.Item("fname"))
            strfieldtype = drValue.Item("fieldtype")
            strPageType = drValue.Item("isdisplay")
            strcodeft = drValue.Item("codeft")
            ' An empty codeft falls back to "01", the plain editor chosen by field type.
            If strcodeft = "" Or strcodeft Is Nothing Then strcodeft = "01"
            strExtbname = Trim(drValue.Item("extbname"))
            strDataTextField = drValue.Item("DataTextl")
            ' The names cross over here. strDataValueField holds datatextd and later becomes a
            ' list's text field, while strValueField holds datavalued and becomes its value field.
            strDataValueField = drValue.Item("datatextd")
            strDDLConditions = drValue.Item("ddlconditions")
            strValueField = drValue.Item("datavalued")
            strAllowNull = drValue.Item("allownull")
            strTitleTextClass = drValue.Item("titleClassName")
            strTitleStyles = drValue.Item("titleStyles")
            strDataClassName = drValue.Item("dataClassName")
            strDataStyles = drValue.Item("dataStyles")
            strDisplayType = drValue.Item("displaytype")
            strTitleMsgVal = drValue.Item("MsgVal")
            strTitleMsgValHead = drValue.Item("msgvalhead")
            strIsDisable = drValue.Item("isdisable")
            strIsBlank = drValue.Item("isblankD")
            strforproperty = drValue.Item("ForProperty")
            strischangeby = drValue.Item("changeby")
            strIsAutoPB = drValue.Item("autopb")
            strDefaultFrom = drValue.Item("codedf")
            strParentField = drValue.Item("definedf")

            ' These are stored before the "g" overrides below, so the query template sees the base
            ' settings even on a "g" form.
            DDLQueryCollection.Item(strBodyKey) = strcodeft
            DDLSqlCollection.Item(strBodyKey) = strDDLConditions
            DDLVFCollection.Item(strBodyKey) = strValueField
            ' A "g" form takes its edit type, display type, dependency, null rule, postback,
            ' title, extension table, list and default settings from the g-suffixed columns.
            ' Precision, separator, styles, scripts and isdisable stay shared.
            If FormType = "g" Then
                strcodeft = drValue.Item("codeftg")
                strDisplayType = drValue.Item("displaytypeg")
                strischangeby = drValue.Item("changebyg")
                strAllowNull = drValue.Item("allownullg")
                strIsAutoPB = drValue.Item("autopbg")
                strTitleString = iMessage.GetTitle(drValue.Item("titlekey2"), drValue.Item("fnameg"))
                strExtbname = Trim(drValue.Item("extbnameg"))
                strIsBlank = drValue.Item("isblankDg")
                strDataValueField = drValue.Item("datatextdg")
                strDDLConditions = drValue.Item("ddlconditionsg")
                strValueField = drValue.Item("datavaluedg")
                strDefaultFrom = drValue.Item("codedfg")
                strParentField = drValue.Item("definedfg")
            End If
            ' Only the exact value "1" turns auto postback on; an empty or any other value leaves
            ' it off.
            blnIsDo = strIsAutoPB = "1"
            strPrecision = drValue.Item("precision")
            strGridSeparator = drValue.Item("separator")
            strExcludeType = drValue.Item("excludetype")
            strExcludeChars = drValue.Item("excludechars")
            Dim IsValue As Boolean = False
            ' An existing bound field with this fid, compared without case, marks the field as
            ' present. A repeat call then adds no second column, but it still adds the editors
            ' again.
            For Each dcol As DataControlField In EditControl.Columns
                If TypeOf dcol Is iBoundField Then
                    If CType(dcol, iBoundField).DataValueField.ToLower = strBodyKey.ToLower Then
                        IsValue = True
                        Exit For
                    End If
                End If
            Next
            If strPageType = "1" Then
                ' The table schema can only tighten the apfield settings. A read-only column
                ' forces the field disabled, and a column that disallows DBNull forces allownull
                ' "0".
                If Not dtTable.Columns(strBodyKey) Is Nothing Then
                    If dtTable.Columns(strBodyKey).ReadOnly Then
                        strIsDisable = "1"
                    End If
                    If Not dtTable.Columns(strBodyKey).AllowDBNull Then
                        strAllowNull = "0"
                    End If
                End If
                Dim bf As iBoundField = New iBoundField
                bf.DefaultFrom = strDefaultFrom
                ' With codedf "ds" or "dq" the definedf value is dropped, so the column's
                ' DefaultValue is empty.
                If strDefaultFrom = "ds" Or strDefaultFrom = "dq" Then strParentField = ""
                bf.DefaultValue = strParentField
                bf.Visible = True
                bf.HeaderText = strTitleString
                bf.DataValueField = strBodyKey
                bf.isDisplay = True
                ' A disabled field other than "02" becomes "08", which falls to Case Else and gets
                ' a label and no editor.
                If strIsDisable = "1" Then
                    bf.ReadOnly = True
                    If strcodeft <> "02" Then
                        strcodeft = "08"
                    End If
                End If
                Dim blnPrimaryKey As Boolean = False
                ' The primary key is matched by column name without case; a key column gets a red
                ' header below.
                For Each dcol As DataColumn In dtTable.PrimaryKey
                    If strBodyKey.ToLower = dcol.ColumnName.ToLower Then
                        blnPrimaryKey = True
                        Exit For
                    End If
                Next
                bf.isPrimaryKey = blnPrimaryKey
                bf.ChangeByField = strischangeby
                bf.AutoPostBack = blnIsDo
                bf.AllowEmpty = strAllowNull <> "0"
                ' precision must hold a number. CInt throws InvalidCastException on an empty or
                ' non-numeric value, which stops the whole build.
                bf.Precision = CInt(strPrecision)
                bf.HasSeparator = strGridSeparator = "1"
                ' When extbname has a space, the text column is named after the word that follows
                ' it. "customer c" with DataTextl "name" gives "c_name", while "customer" gives
                ' "customer_name". Both settings must be non-empty, else the column has no text
                ' field.
                If strExtbname <> "" And strDataTextField <> "" Then
                    If strExtbname.IndexOf(" ") > -1 Then
                        bf.DataTextField = Split(strExtbname, " ")(1) & "_" & strDataTextField
                    Else
                        bf.DataTextField = strExtbname & "_" & strDataTextField
                    End If
                Else
                    bf.DataTextField = ""
                End If
                bf.ControlID = strControlID
                bf.ItemType = Me.GetFieldType(strfieldtype)
                If strfieldtype = "numeric" Or strfieldtype = "money" Or strfieldtype = "int" Or strfieldtype = "idy" Or strfieldtype = "intmoney" Then
                    bf.HeaderStyle.HorizontalAlign = HorizontalAlign.Right
                    bf.ItemStyle.HorizontalAlign = HorizontalAlign.Right
                Else
                    bf.HeaderStyle.HorizontalAlign = HorizontalAlign.Left
                    bf.ItemStyle.HorizontalAlign = HorizontalAlign.Left
                End If
                ' Header colour ranks primary key (red) over not-null (blue); other headers keep
                ' their default colour. All headers are bold here.
                If blnPrimaryKey Then
                    bf.HeaderStyle.ForeColor = System.Drawing.Color.Red
                    bf.HeaderStyle.Font.Bold = True

                ElseIf strAllowNull = "0" Then
                    bf.HeaderStyle.ForeColor = System.Drawing.Color.Blue
                    bf.HeaderStyle.Font.Bold = True
                Else
                    bf.HeaderStyle.Font.Bold = True
                End If
                bf.HeaderStyle.Wrap = False
                bf.ItemStyle.Wrap = False
                Dim clientManger As ClientScriptManager
                ' Before the grid sits on a page its Page is Nothing, so scripts are registered
                ' through _Page instead.
                If Not EditControl.Page Is Nothing Then
                    clientManger = EditControl.Page.ClientScript
                Else
                    clientManger = _Page.ClientScript
                End If
                ' A script is registered only when MsgVal has at least two lines. The first line
                ' is skipped and the second picks startup script versus script block. The whole
                ' text is registered under a key made of fid, grid client ID and ForProperty.
                If strTitleMsgVal <> "" Then
                    Dim sr As System.IO.StringReader
                    sr = New System.IO.StringReader(strTitleMsgVal)
                    Dim blnRead As Boolean = True
                    If sr.ReadLine Is Nothing Then
                    Else
                        Dim _LineString As String = sr.ReadLine
                        If _LineString Is Nothing Then
                        Else
                            If _LineString.IndexOf("StartupScript") > -1 Then
                                clientManger.RegisterStartupScript(clientManger.GetType, strBodyKey + "_HDB_" + EditControl.ClientID + "_" + strforproperty, strTitleMsgVal)
                            Else
                                clientManger.RegisterClientScriptBlock(clientManger.GetType, strBodyKey + "_HDB_" + EditControl.ClientID + "_" + strforproperty, strTitleMsgVal)
                            End If
                        End If
                    End If
                    sr = Nothing

                End If
                ' msgvalhead follows the same rule. Its key carries "_HDB_HEAD_", so it does not
                ' collide with the MsgVal key of the same field.
                If strTitleMsgValHead <> "" Then
                    Dim sr As System.IO.StringReader
                    sr = New System.IO.StringReader(strTitleMsgValHead)
                    Dim blnRead As Boolean = True
                    If sr.ReadLine Is Nothing Then
                    Else
                        Dim _LineString As String = sr.ReadLine
                        If _LineString Is Nothing Then
                        Else
                            If _LineString.IndexOf("StartupScript") > -1 Then
                                clientManger.RegisterStartupScript(clientManger.GetType, strBodyKey + "_HDB_HEAD_" + EditControl.ClientID + "_" + strforproperty, strTitleMsgValHead)
                            Else
                                clientManger.RegisterClientScriptBlock(clientManger.GetType, strBodyKey + "_HDB_HEAD_" + EditControl.ClientID + "_" + strforproperty, strTitleMsgValHead)
                            End If
                        End If
                    End If
                    sr = Nothing

                End If
                ' dataClassName and dataStyles apply to the column's data cells, and titleStyles
                ' to its header.
                If strDataClassName <> "" Then
                    bf.CssClass = strDataClassName
                End If
                If strDataStyles <> "" Then
                    bf.Style = strDataStyles
                End If
                If strTitleTextClass <> "" Then
                    bf.CssClass = strTitleTextClass
                End If
                If strTitleStyles <> "" Then
                    bf.TitleStyle = strTitleStyles
                End If
                ' Identity fields are forced to "08" after the disabled check, so they become
                ' read-only labels even when isdisable is "0". Their bound and text fields are
                ' cleared.
                If strfieldtype = "idy" Then
                    strcodeft = "08"
                    bf.ReadOnly = True
                    bf.iDentity = True
                    bf.DataValueField = ""
                    bf.DataTextField = ""
                    bf.HeaderStyle.HorizontalAlign = HorizontalAlign.Center
                    bf.ItemStyle.HorizontalAlign = HorizontalAlign.Center
                End If
                ' Only these five types get a format. numeric takes its pattern from precision and
                ' separator, and types such as month, idy or text show unformatted.
                If strfieldtype = "int" Or strfieldtype = "intmoney" Then
                    bf.DataFormatString = "{0:#,###}"
                ElseIf strfieldtype = "money" Then
                    bf.DataFormatString = "{0:N}"
                ElseIf strfieldtype = "numeric" Then
                    bf.DataFormatString = iFunctions.GetDataGridFormatString(strPrecision, strGridSeparator)
                ElseIf strfieldtype = "date" Then
                    bf.DataFormatString = "{0:yyyy/MM/dd}"
                End If
                ' excludetype "1" to "5" picks the character filter, and only "4" and "5" also
                ' take the excludechars list. Any other value leaves the column's default.
                If strExcludeType = "1" Then
                    bf.ExcludeCharType = ExcludeType.ExcludeWords
                ElseIf strExcludeType = "2" Then
                    bf.ExcludeCharType = ExcludeType.ExcludeChinese
                ElseIf strExcludeType = "3" Then
                    bf.ExcludeCharType = ExcludeType.ExcludeChinesePunctuation
                ElseIf strExcludeType = "4" Then
                    bf.ExcludeCharType = ExcludeType.ExcludeChar
                    bf.ExcludeChars = strExcludeChars
                ElseIf strExcludeType = "5" Then
                    bf.ExcludeCharType = ExcludeType.ExcludeCharList
                    bf.ExcludeChars = strExcludeChars
                End If

                ' Each branch creates an editor only when isdisable is exactly "0". An empty or
                ' other value still gives the column its control type but no editor in
                ' HiddenPanel.
                Select Case strcodeft
                    Case "01" '普通类型的字段
                        If strfieldtype = "numeric" Or strfieldtype = "money" Or strfieldtype = "int" Or strfieldtype = "idy" Or strfieldtype = "intmoney" Then
                            If strPageType = "1" And strIsDisable = "0" Then
                                Dim iTextBoxNumeric1 As iTextBoxNumeric = New iTextBoxNumeric
                                iTextBoxNumeric1.Precision = CInt(strPrecision)
                                iTextBoxNumeric1.HasSeparator = strGridSeparator = "1"
                                iTextBoxNumeric1.NumericType = GetFieldType(strfieldtype)
                                iTextBoxNumeric1.ID = strControlID
                                ' Every editor is tagged with Gid in a griddataschema attribute,
                                ' so editors of different grids on one page can be told apart by
                                ' schema.
                                iTextBoxNumeric1.Attributes.Add("griddataschema", Gid)
                                iTextBoxNumeric1.Title = strTitleString
                                If strDataClassName <> "" Then
                                    iTextBoxNumeric1.CssClass = strDataClassName
                                End If
                                If strDataStyles <> "" Then
                                    iTextBoxNumeric1.Attributes.Add("Style", strDataStyles)
                                End If
                                HiddenPanel.Controls.Add(iTextBoxNumeric1)
                            End If
                            bf.ControlType = iControlType.TextBoxNumeric
                        ElseIf strfieldtype = "date" Then
                            If strPageType = "1" And strIsDisable = "0" Then
                                Dim iTextBoxDate1 As iTextBoxDate = New iTextBoxDate
                                iTextBoxDate1.iItemType = iDateType.ItemIsDate
                                iTextBoxDate1.Title = strTitleString
                                iTextBoxDate1.MaxLength = 10
                                iTextBoxDate1.ID = strControlID
                                iTextBoxDate1.Attributes.Add("griddataschema", Gid)
                                If strDataClassName <> "" Then
                                    iTextBoxDate1.CssClass = strDataClassName
                                End If
                                If strDataStyles <> "" Then
                                    iTextBoxDate1.Attributes.Add("Style", strDataStyles)
                                End If
                                HiddenPanel.Controls.Add(iTextBoxDate1)
                            End If
                            bf.ControlType = iControlType.TextBoxDate
                        ElseIf strfieldtype = "month" Then
                            If strPageType = "1" And strIsDisable = "0" Then
                                Dim iTextBoxMonth1 As iTextBoxMonth = New iTextBoxMonth
                                iTextBoxMonth1.ID = strControlID
                                iTextBoxMonth1.Attributes.Add("griddataschema", Gid)
                                iTextBoxMonth1.MaxLength = 7
                                iTextBoxMonth1.Title = strTitleString
                                If strDataClassName <> "" Then
                                    iTextBoxMonth1.CssClass = strDataClassName
                                End If
                                If strDataStyles <> "" Then
                                    iTextBoxMonth1.Attributes.Add("Style", strDataStyles)
                                End If
                                HiddenPanel.Controls.Add(iTextBoxMonth1)
                            End If
                            bf.ControlType = iControlType.TextBoxMonth
                        Else
                            If strPageType = "1" And strIsDisable = "0" Then
                                Dim iTextBox1 As iTextBox = New iTextBox
                                iTextBox1.ItemType = iItemType.ItemIsString
                                iTextBox1.ID = strControlID
                                iTextBox1.Attributes.Add("griddataschema", Gid)
                                iTextBox1.Title = strTitleString
                                If strDataClassName <> "" Then
                                    iTextBox1.CssClass = strDataClassName
                                End If
                                If strDataStyles <> "" Then
                                    iTextBox1.Attributes.Add("Style", strDataStyles)
                                End If
                                ' Text length follows the schema column. DataColumn.MaxLength is
                                ' -1 when no limit is known, and then the box keeps its own
                                ' default.
                                If Not dtTable.Columns(strBodyKey) Is Nothing Then
                                    Dim blMaxLength As Integer = dtTable.Columns(strBodyKey).MaxLength
                                    If blMaxLength >= 0 Then
                                        iTextBox1.MaxLength = blMaxLength
                                    End If
                                End If
                                ' The text box gets the same exclusion rule as its column, so
                                ' input is filtered in the editor as well.
                                If strExcludeType = "1" Then
                                    iTextBox1.ExcludeCharType = Belneren.Web.UI.WebControls.ExcludeType.ExcludeWords
                                ElseIf strExcludeType = "2" Then
                                    iTextBox1.ExcludeCharType = Belneren.Web.UI.WebControls.ExcludeType.ExcludeChinese
                                ElseIf strExcludeType = "3" Then
                                    iTextBox1.ExcludeCharType = Belneren.Web.UI.WebControls.ExcludeType.ExcludeChinesePunctuation
                                ElseIf strExcludeType = "4" Then
                                    iTextBox1.ExcludeCharType = Belneren.Web.UI.WebControls.ExcludeType.ExcludeChar
                                    iTextBox1.ExcludeChars = strExcludeChars
                                ElseIf strExcludeType = "5" Then
                                    iTextBox1.ExcludeCharType = Belneren.Web.UI.WebControls.ExcludeType.ExcludeCharList
                                    iTextBox1.ExcludeChars = strExcludeChars
                                End If
                                HiddenPanel.Controls.Add(iTextBox1)
                            End If

                            bf.ControlType = iControlType.TextBox
                        End If
                    Case "02"   '隐藏控件
                        ' Code "02" creates no editor. The column renders as a hidden control with
                        ' displaytype as its ValueType, and it keeps this code even when disabled.
                        bf.ControlType = iControlType.Hidden

                        bf.ValueType = strDisplayType
                    Case "03"    '如果不可见就不添加控件
                        If strPageType = "1" And strIsDisable = "0" Then
                            Dim iDropDownList1 As iDropDownList = New iDropDownList
                            iDropDownList1.ID = strControlID
                            iDropDownList1.Attributes.Add("griddataschema", Gid)
                            iDropDownList1.DataValueField = strValueField
                            iDropDownList1.DataTextField = strDataValueField
                            ' The bound field names are repeated as ValueField and TextField
                            ' attributes on the rendered list.
                            iDropDownList1.Attributes.Add("ValueField", strValueField)
                            iDropDownList1.Attributes.Add("TextField", strDataValueField)
                            iDropDownList1.Title = strTitleString
                            If strDataClassName <> "" Then
                                iDropDownList1.CssClass = strDataClassName
                            End If
                            If strDataStyles <> "" Then
                                iDropDownList1.Attributes.Add("Style", strDataStyles)
                            End If
                            ' With a changeby list the drop-down is added here without data; only
                            ' a list with no dependency is bound now.
                            If strischangeby = "" Then
                                ' An "xml::" prefix, in any case, sends the conditions to
                                ' iXmlProvider. For example, "XML::kind='a'" becomes "kind='a'",
                                ' is resolved with NewLoad against FormTable and FieldsAndValue,
                                ' and is passed with extbname to GetDataView. Any other text is
                                ' resolved with False and bound as a query.
                                If Left(strDDLConditions, 5).ToLower = "xml::" Then
                                    strDDLConditions = Right(strDDLConditions, Len(strDDLConditions) - 5)
                                    strDDLConditions = GetRealSQL(strDDLConditions, NewLoad, FormTable, FieldsAndValue)
                                    iDropDownList1.DataBind(Belneren.Web.DataAccess.iXmlProvider.GetDataView(strExtbname, strDDLConditions), strIsBlank = "1")
                                Else
                                    strDDLConditions = GetRealSQL(strDDLConditions, False, FormTable, FieldsAndValue)
                                    iDropDownList1.DataBind(strDDLConditions, strIsBlank = "1")
                                End If
                            End If
                            HiddenPanel.Controls.Add(iDropDownList1)
                        End If

                        bf.ControlType = iControlType.DropDownList
                    Case "05"    '如果不可见就不添加控件
                        If strPageType = "1" And strIsDisable = "0" Then
                            Dim iTextBox1 As iTextBox = New iTextBox
                            iTextBox1.ItemType = iItemType.ItemIsString
                            iTextBox1.TextMode = TextBoxMode.MultiLine
                            ' The memo box is a multi-line text box of 100 by 100 pixels.
                            iTextBox1.Width = New Unit(100)
                            iTextBox1.Height = New Unit(100)
                            iTextBox1.ID = strControlID
                            iTextBox1.Attributes.Add("griddataschema", Gid)
                            iTextBox1.Title = strTitleString
                            If strDataClassName <> "" Then
                                iTextBox1.CssClass = strDataClassName
                            End If
                            If strDataStyles <> "" Then
                                iTextBox1.Attributes.Add("Style", strDataStyles)
                            End If
                            HiddenPanel.Controls.Add(iTextBox1)
                        End If

                        bf.ControlType = iControlType.TextBox
                    Case "11"    '如果不可见就不添加控件
                        If strPageType = "1" And strIsDisable = "0" Then
                            Dim iSelectForm1 As iSelectForm = New iSelectForm
                            iSelectForm1.ID = strControlID
                            iSelectForm1.Attributes.Add("griddataschema", Gid)
                            iSelectForm1.DataValueField = strValueField
                            iSelectForm1.DataTextField = strDataValueField
                            iSelectForm1.DataSchema = Gid
                            iSelectForm1.Title = strTitleString
                            If strDataClassName <> "" Then
                                iSelectForm1.CssClass = strDataClassName
                            End If
                            If strDataStyles <> "" Then
                                iSelectForm1.cssStyle = strDataStyles
                            End If
                            iSelectForm1.FieldID = strBodyKey
                            ' As with "12", only "onlytext" and "onlyvalue" narrow the display;
                            ' any other displaytype, including empty, shows text with value.
                            If strDisplayType = "onlytext" Then
                                iSelectForm1.DisplayType = iDisplayType.OnlyText
                            ElseIf strDisplayType = "onlyvalue" Then
                                iSelectForm1.DisplayType = iDisplayType.OnlyValue
                            Else
                                iSelectForm1.DisplayType = iDisplayType.TextAndValue

                            End If
                            HiddenPanel.Controls.Add(iSelectForm1)
                        End If
                        bf.ValueType = strDisplayType
                        bf.ControlType = iControlType.iSelectForm
                    Case "12"    '如果不可见就不添加控件
                        If strPageType = "1" And strIsDisable = "0" Then
                            Dim iDropDownInput1 As iDropDownInput = New iDropDownInput
                            iDropDownInput1.ID = strControlID
                            iDropDownInput1.Attributes.Add("griddataschema", Gid)
                            iDropDownInput1.DataValueField = strValueField
                            iDropDownInput1.DataTextField = strDataValueField
                            iDropDownInput1.DataSchema = Gid
                            iDropDownInput1.Title = strTitleString
                            If strDataClassName <> "" Then
                                iDropDownInput1.CssClass = strDataClassName
                            End If
                            If strDataStyles <> "" Then
                                iDropDownInput1.cssStyle = strDataStyles
                            End If
                            ' The drop-down input takes its lookups from QueryHandle.aspx, a path
                            ' relative to the page. It also gets the grid's client ID.
                            iDropDownInput1.URL = "../common/QueryHandle.aspx"
                            iDropDownInput1.FieldID = strBodyKey
                            If strDisplayType = "onlytext" Then
                                iDropDownInput1.DisplayType = iDisplayType.OnlyText
                            ElseIf strDisplayType = "onlyvalue" Then
                                iDropDownInput1.DisplayType = iDisplayType.OnlyValue
                            Else
                                iDropDownInput1.DisplayType = iDisplayType.TextAndValue
                            End If
                            iDropDownInput1.GridViewId = GridView.ClientID
                            HiddenPanel.Controls.Add(iDropDownInput1)
                        End If
                        bf.ValueType = strDisplayType
                        bf.ControlType = iControlType.DropDownInput
                    Case "15"    '如果不可见就不添加控件
                        If strPageType = "1" And strIsDisable = "0" Then
                            Dim iSelectDate1 As iSelectDate = New iSelectDate
                            iSelectDate1.ID = strControlID
                            iSelectDate1.Attributes.Add("griddataschema", Gid)
                            iSelectDate1.Title = strTitleString
                            If strDataClassName <> "" Then
                                iSelectDate1.CssClass = strDataClassName
                            End If
                            If strDataStyles <> "" Then
                                iSelectDate1.cssStyle = strDataStyles
                            End If
                            HiddenPanel.Controls.Add(iSelectDate1)
                        End If
                        bf.ControlType = iControlType.iSelectDate
                    Case "10" '绑定记录集
                        ' Code "10" creates no editor; the column itself is typed as a drop-down
                        ' list, with displaytype as its ValueType.
                        bf.ControlType = iControlType.DropDownList
                        bf.ValueType = strDisplayType
                    Case Else
                        bf.ControlType = iControlType.Label
                End Select

                ' A column is added once per fid. On a repeat call bf is still fully built, but
                ' the existing column is kept.
                If Not IsValue Then
                    EditControl.Columns.Add(bf)
                End If
            Else
                Dim blnIsParentKeyBody As Boolean = False
                Dim strKeyBodyKey As String = ""
                ' Hidden fields of a "bg" form, or of any form whose page type is "12", are looked
                ' up in apkey as body keys of the parent link.
                If FormType = "bg" Or ModularService.GetPageType(Pgid) = "12" Then
                    Dim drKey As DataRow()
                    ' The lookup matches parentgid, gid and bodykey together, and only the first
                    ' matching row supplies parentkey.
                    drKey = iXmlProvider.SelectRecordsRunTime("apkey", Pgid, "parentgid='" + ParentGid + "' and gid='" + Gid + "' and bodykey='" + strBodyKey + "'")
                    If drKey.Length > 0 Then
                        blnIsParentKeyBody = True
                        strKeyBodyKey = drKey(0).Item("parentkey")
                    Else
                        blnIsParentKeyBody = False
                        strKeyBodyKey = strControlID
                    End If
                    drKey = Nothing
                End If
                ' A parent-key field gets no column. Instead a text box with an ID such as
                ' "g1_orderno_ParentKey" goes to ParentRequest, naming the body field in iField
                ' and the parent key in iParentField. Gid is its CSS class, so all such boxes of
                ' one grid share that class.
                If blnIsParentKeyBody Then
                    Dim ParentObject1 As iTextBox = New iTextBox
                    ParentObject1.ItemType = iItemType.ItemIsString
                    ParentObject1.ID = String.Format("{0}_{1}_ParentKey", Gid, strBodyKey)
                    ParentObject1.Attributes.Add("iField", strBodyKey)
                    ParentObject1.Attributes.Add("iParentField", strKeyBodyKey)
                    ParentObject1.CssClass = Gid
                    ParentRequest.Controls.Add(ParentObject1)
                Else
                    ' Any other hidden field becomes a read-only, non-displayed label column that
                    ' still carries its default source and default value.
                    If Not IsValue Then
                        Dim bf2 As iBoundField = New iBoundField
                        bf2.HeaderText = strTitleString
                        bf2.DataValueField = strBodyKey
                        bf2.DataTextField = ""
                        bf2.ReadOnly = True
                        bf2.isDisplay = False
                        bf2.isPrimaryKey = False
                        bf2.ControlType = iControlType.Label
                        bf2.DefaultFrom = strDefaultFrom
                        bf2.DefaultValue = strParentField
                        EditControl.Columns.Add(bf2)
                    End If
                End If

            End If

        Next
        ' The schema table is disposed only after every field has been handled, since each
        ' iteration reads it.
        dtTable.Dispose()
        ' Line breaks become spaces so the searches for " from ", " where " and " order by " below
        ' also match when the filter spans lines.
        SelectSqlFilter = Replace(SelectSqlFilter, vbCrLf, " ")
        ' A "bg" form limits the rows to those of the current parent record, whose key values are
        ' read from the request by the parent table's primary key names.
        If FormType = "bg" Then
            Dim strParentPageType As String = ModularService.GetPageType(Pgid)
            Dim dtPrimaryKey As DataTable = dbBase.GetDataTableSchemaOnly(ModularService.GetTableName(ParentGid))
            Dim drKey As DataRow() = iXmlProvider.SelectRecordsRunTime("apkey", Pgid, "gid='" + Gid + "'")
            ' Each apkey row matches its parentkey to a parent key column. For example, body key
            ' "orderno", parent column "OrderNo" with request value 42, and table "orderd" add
            ' "orderd.orderno=42 and ", with the value unquoted.
            If drKey.Length > 0 Then
                '1:N 的父子页面
                For Each dr As DataRow In drKey
                    For Each dcol As DataColumn In dtPrimaryKey.PrimaryKey
                        If dcol.ColumnName.ToLower = dr.Item("parentkey").ToString.ToLower Then
                            ' An empty parent key value adds "1=0", so a parent with no key yet
                            ' shows no child rows.
                            If RequestValue(dcol.ColumnName) = "" Then
                                strSqlWhere = strSqlWhere & "1=0 and "
                            Else
                                strSqlWhere = strSqlWhere + (strTableName & "." + dr.Item("bodykey") + "=" + RequestValue(dcol.ColumnName) + " and ")
                            End If
                        End If
                    Next
                Next
            Else
                '1:1 的父子页面
                For Each drCol As DataColumn In dtPrimaryKey.PrimaryKey
                    If RequestValue(drCol.ColumnName) = "" Then
                        strSqlWhere = strSqlWhere & "1=0 and "
                    Else
                        strSqlWhere = strSqlWhere & strTableName & "." & drCol.ColumnName & "=" & RequestValue(drCol.ColumnName) & " and "
                    End If
                Next
            End If
            dtPrimaryKey.Dispose()

            Try
                ' The last four characters, "and ", are cut, so "orderd.orderno=42 and " becomes
                ' "orderd.orderno=42 ". If no condition was added, Left gets a negative length and
                ' throws. The error is then rethrown with Pgid, Gid and the apkey count.
                strSqlWhere = Left(strSqlWhere, Len(strSqlWhere) - 4)
            Catch ex As Exception
                Throw New Exception(Pgid & "  " & Gid & "   " & drKey.Length.ToString)
            End Try
            ' strWhere is the text from the last " from " on, so a where or order by in an earlier
            ' subquery is not counted. The filter must contain " from "; otherwise the start is 0
            ' and Mid throws.
            Dim strWhere As String = Mid(SelectSqlFilter, SelectSqlFilter.ToLower.LastIndexOf(" from ") + 1, Len(SelectSqlFilter))
            strWhere = Replace(strWhere, vbCrLf, "")
            If InStr(strWhere, " order by ") <> 0 Then
                If InStr(strWhere, " where ") <> 0 Then
                    ' The condition is spliced in before the last "order by". "select * from t
                    ' where a=1 order by b" becomes "select * from t where a=1  and t.k=5  order
                    ' by b", and a filter without a where clause gets " where " instead.
                    dynaSql = Mid(SelectSqlFilter, 1, SelectSqlFilter.ToLower.LastIndexOf("order by")) & " and " & strSqlWhere & " " & Mid(SelectSqlFilter, SelectSqlFilter.ToLower.LastIndexOf("order by") + 1, Len(SelectSqlFilter))
                Else
                    dynaSql = Mid(SelectSqlFilter, 1, SelectSqlFilter.ToLower.LastIndexOf("order by")) & " where " & strSqlWhere & " " & Mid(SelectSqlFilter, SelectSqlFilter.ToLower.LastIndexOf("order by") + 1, Len(SelectSqlFilter))
                End If
            Else
                If InStr(strWhere, " where ") <> 0 Then
                    dynaSql = SelectSqlFilter & " and " & strSqlWhere
                Else
                    dynaSql = SelectSqlFilter & " where " & strSqlWhere
                End If
            End If
            ' Placeholders left in the text are resolved from RequestValue by GetRealSql before
            ' the query is returned.
            dynaSql = iFunctions.GetRealSql(dynaSql, RequestValue)
            Return dynaSql
        Else

            Dim strWord As String
            Dim strWords As String()

            ' Every other form type expands the filter as a template split on "@@". A piece ending
            ' in an operator suffix is a token; any other piece is literal SQL. A token such as
            ' "custno#a#str#single" gives the request field, the table alias, "str" for quoted
            ' text, and the operator.
            strWords = Split(SelectSqlFilter, "@@")
            Dim strWordWhere As String()
            Dim strParameter As String
            For Each strWord In strWords
                If Trim(strWord).EndsWith("#single") Then
                    strWordWhere = Split(strWord, "#")
                    strParameter = Trim(strWordWhere(0))
                    ' The drop-down test uses the base codeft kept in the hashtable. A name that
                    ' is not a field of this grid returns Nothing and takes the plain path.
                    If DDLQueryCollection.Item(strParameter) = "03" Then
                        ' With no value chosen, a "03" field is limited to the values its
                        ' drop-down can list, or to empty strings. The result looks like
                        ' "(a.custno in ( select code from (...) ddl_custno ) or a.custno='')".
                        If RequestValue(strParameter) = "" Then
                            Dim qryStr As String = DDLSqlCollection.Item(strParameter)
                            qryStr = Replace(qryStr, vbCrLf, "")
                            If LCase(qryStr).IndexOf(" order by ") > -1 Then
                                ' Left keeps the text before " order by " plus its leading space,
                                ' so "select code from c order by code" becomes "select code from
                                ' c ".
                                qryStr = Left(qryStr, LCase(qryStr).IndexOf(" order by ") + 1)
                            End If

                            Dim strDDL As String = " select " + DDLVFCollection.Item(strParameter) + " from (" + GetRealSQL(qryStr, False, Nothing, RequestValue) + ") ddl_" + strParameter
                            dynaSql = dynaSql & "(" & strWordWhere(1) & "." & strParameter & " in ( " & strDDL & " )" & " or " & strWordWhere(1) & "." & strParameter & "='')"
                        Else
                            ' A chosen value is compared as quoted text with single quotes
                            ' doubled, so O'Neil is written as 'O''Neil'.
                            dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & "='" & Replace(RequestValue(strParameter), "'", "''") & "'"
                        End If
                    Else
                        ' An empty value adds " 1=1 ", which keeps the joining text around the
                        ' token well formed while filtering nothing. With a value, "str" quotes it
                        ' and other types pass it through SqlNumberOrText.
                        If RequestValue(strParameter) = "" Then
                            dynaSql = dynaSql & " 1=1 "
                        Else
                            Dim strCode As String = "="
                            If strWordWhere(2) = "str" Then
                                dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & strCode & "'" & Replace(RequestValue(strParameter), "'", "''") & "'"
                            Else
                                dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & strCode & SqlNumberOrText(RequestValue(strParameter))
                            End If
                        End If
                    End If
                ElseIf Trim(strWord).EndsWith("#between") Then

                    ' The end of a range comes from the request field named "end" plus the
                    ' parameter, so "code" pairs with "endcode".
                    strWordWhere = Split(strWord, "#")
                    strParameter = Trim(strWordWhere(0))
                    If strWordWhere(2) = "str" Then
                        ' For text ranges, only an end gives "<=", only a start gives ">=", and
                        ' both give between, e.g. "a.code between  'A' and 'M'". Neither gives
                        ' "'1'='1'". Values are trimmed only in the between case.
                        If Trim(RequestValue(strParameter)) = "" And Trim(RequestValue("end" & strParameter)) <> "" Then
                            dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & "<='" & Replace(RequestValue("end" & strParameter), "'", "''") & "'"
                        ElseIf Trim(RequestValue(strParameter)) <> "" And Trim(RequestValue("end" & strParameter)) = "" Then
                            dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & ">='" & Replace(RequestValue(strParameter), "'", "''") & "'"
                        ElseIf Trim(RequestValue(strParameter)) <> "" And Trim(RequestValue("end" & strParameter)) <> "" Then
                            dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & " between  '" & Replace(Trim(RequestValue(strParameter)), "'", "''") & "' and '" & Replace(Trim(RequestValue("end" & strParameter)), "'", "''") & "'"
                        Else
                            dynaSql = dynaSql & " '1'='1' "
                        End If
                    Else
                        Dim tmpParameterValue As String
                        If RequestValue(strParameter) = "" Then
                            tmpParameterValue = "0"
                        Else
                            tmpParameterValue = RequestValue(strParameter)
                        End If
                        ' Other types follow the same four cases, but values pass through
                        ' SqlNumberOrText instead of being quoted.
                        If Trim(RequestValue(strParameter)) = "" And Trim(RequestValue("end" & strParameter)) <> "" Then
                            dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & "<=" & SqlNumberOrText(RequestValue("end" & strParameter)) & " "
                        ElseIf Trim(RequestValue(strParameter)) <> "" And Trim(RequestValue("end" & strParameter)) = "" Then
                            dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & ">=" & SqlNumberOrText(RequestValue(strParameter)) & " "
                        ElseIf Trim(RequestValue(strParameter)) <> "" And Trim(RequestValue("end" & strParameter)) <> "" Then
                            dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & " between  " & SqlNumberOrText(Trim(RequestValue(strParameter))) & " and " & SqlNumberOrText(Trim(RequestValue("end" & strParameter))) & " "
                        Else
                            dynaSql = dynaSql & " '1'='1' "
                        End If

                    End If

                ElseIf Trim(strWord).EndsWith("#like") Then

                    strWordWhere = Split(strWord, "#")
                    strParameter = Trim(strWordWhere(0))
                    ' A like token always filters, even on an empty value, which yields like '%%'.
                    If strWordWhere(2) = "str" Then
                        dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & " like '%" & Replace(RequestValue(strParameter), "'", "''") & "%'"
                    Else
                        ' For non-text types on PgSql the column is cast to varchar so like can
                        ' apply. Other databases compare the column as it is.
                        dynaSql = dynaSql & IIf(DbSelector.DataBaseType = DbSelector.DBType.PgSql, "cast(" & strWordWhere(1) & "." & strParameter & " as varchar)", strWordWhere(1) & "." & strParameter) & " like '%" & Replace(RequestValue(strParameter), "'", "''") & "%'"
                    End If

                ElseIf Trim(strWord).EndsWith("#more") Then

                    strWordWhere = Split(strWord, "#")
                    strParameter = Trim(strWordWhere(0))
                    ' "#more" and "#little" are one-sided bounds, >= and <= respectively. An empty
                    ' value adds "1=1".
                    If RequestValue(strParameter) <> "" Then '查询的时候
                        If strWordWhere(2) = "str" Then
                            dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & " >= '" & Replace(RequestValue(strParameter), "'", "''") & "'"
                        Else
                            dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & " >= " & SqlNumberOrText(RequestValue(strParameter)) & ""
                        End If
                    Else
                        dynaSql = dynaSql & "1=1"

                    End If
                ElseIf Trim(strWord).EndsWith("#little") Then

                    strWordWhere = Split(strWord, "#")
                    strParameter = Trim(strWordWhere(0))
                    If RequestValue(strParameter) <> "" Then
                        If strWordWhere(2) = "str" Then
                            dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & " <= '" & Replace(RequestValue(strParameter), "'", "''") & "'"
                        Else
                            dynaSql = dynaSql & strWordWhere(1) & "." & strParameter & " <= " & SqlNumberOrText(RequestValue(strParameter)) & ""
                        End If
                    Else
                        dynaSql = dynaSql & "1=1"
                    End If


                ElseIf Trim(strWord).EndsWith("#r") Then

                    ' "#r" copies the request value into the SQL text with only single quotes
                    ' doubled. The name is the token text before "#r", not trimmed.
                    strParameter = Split(strWord, "#r")(0)
                    dynaSql = dynaSql & Replace(RequestValue(strParameter), "'", "''")
                ElseIf Trim(strWord).EndsWith("#e") Then
                    strParameter = Split(strWord, "#e")(0)
                    ' "#e" works like "#r" but puts a fixed literal in place of an empty or
                    ' missing value.
                    If RequestValue(strParameter) = "" Or RequestValue(strParameter) Is Nothing Then
                        dynaSql = dynaSql & "zzzzzzzzzzzzzzzzzzzzzzz"
                    Else
                        dynaSql = dynaSql & Replace(RequestValue(strParameter), "'", "''")
                    End If
                ElseIf Trim(strWord).EndsWith("#s") Then
                    ' "#s" inserts the UserProfile item of that name, with no quoting or escaping.
                    strParameter = Split(strWord, "#s")(0)
                    dynaSql = dynaSql & UserProfile.Items(strParameter)
                Else
                    ' Literal pieces between tokens are appended unchanged; this is how the
                    ' template's keywords and its joining and/or text reach the result.
                    dynaSql = dynaSql & strWord
                End If
            Next
            ' Unlike the "bg" path, this result is not passed through GetRealSql.
            Return dynaSql
        End If

    End Function
End Class
