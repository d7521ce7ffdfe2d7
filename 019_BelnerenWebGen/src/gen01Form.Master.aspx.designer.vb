Partial Public Class gen01Form
    Inherits Global.System.Web.UI.Page

    '''<summary>
    '''TjReportTd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents TjReportTd As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''newgid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents newgid As Global.System.Web.UI.HtmlControls.HtmlTableCell

    '''<summary>
    '''ILiteral11 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral11 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''g_formtype control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_formtype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral89 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral89 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''g_userid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_userid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral17 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral17 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel8 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''g_parentpage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_parentpage As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''g_ILiteral12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_ILiteral12 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''g_numonpage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_numonpage As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''ILiteral90 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral90 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''g_compid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_compid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''g_gid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_gid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral19 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral19 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel9 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''g_formpage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_formpage As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral18 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral18 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''g_isfax control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_isfax As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''UpdatePanel1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''MasterGridView control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MasterGridView As Global.Belneren.Web.UI.WebControls.iEditGridView

    '''<summary>
    '''ILiteral28 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral28 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''g_addcondition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_addcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral29 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral29 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''g_editcondition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_editcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral30 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral30 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''g_delcondition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_delcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''g_btnGenerateSQL control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_btnGenerateSQL As Global.Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''UpdatePanel14 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel14 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''g_qryfilter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_qryfilter As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral91 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral91 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''g_document control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_document As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IShowDialog9 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''ILiteral92 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral92 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''g_mtalign control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents g_mtalign As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''ILiteral20 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral20 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''f_formtype control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents f_formtype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''f_ILiteral12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents f_ILiteral12 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''f_numonpage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents f_numonpage As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''f_gid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents f_gid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral22 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral22 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel10 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel10 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''f_parentpage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents f_parentpage As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''UpdatePanel2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel2 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''MasterFormView control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents MasterFormView As Global.Belneren.Web.UI.WebControls.iEditGridView

    '''<summary>
    '''ILiteral16 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral16 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''f_addcondition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents f_addcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral31 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral31 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''f_editcondition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents f_editcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral94 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral94 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''f_delcondition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents f_delcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral12 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''bg_formtype control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bg_formtype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''bg_ILiteral12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bg_ILiteral12 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''bg_numonpage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bg_numonpage As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''ILiteral21 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral21 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel11 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel11 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''bg_parentpage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bg_parentpage As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral23 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral23 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''bg_isfax control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bg_isfax As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''bg_gid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bg_gid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral24 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral24 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel12 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''bg_formpage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bg_formpage As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''bg_maintitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bg_maintitle As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog11 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IShowDialog11 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''bg_mtalign control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bg_mtalign As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''UpdatePanel3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel3 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''DetailGridView control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DetailGridView As Global.Belneren.Web.UI.WebControls.iEditGridView

    '''<summary>
    '''ILiteral33 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral33 As Global.Belneren.Web.UI.WebControls.iLiteral
End Class
