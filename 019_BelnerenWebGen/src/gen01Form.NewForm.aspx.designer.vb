Imports Belneren.Web.UI

Partial Public Class gen01Form
    Inherits Global.System.Web.UI.Page

    '''<summary>
    '''new_gid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents new_gid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral39 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral39 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''new_formtype 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents new_formtype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral40 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral40 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''new_numonpage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents new_numonpage As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''ILiteral41 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral41 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel22 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents UpdatePanel22 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''new_parentpage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents new_parentpage As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral58 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral58 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''new_isfax 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents new_isfax As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''new_maintitle 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents new_maintitle As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''new_mtalign 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents new_mtalign As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral77 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral77 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel24 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents UpdatePanel24 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''new_formpage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents new_formpage As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''NewFormView 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents NewFormView As Global.Belneren.Web.UI.WebControls.iEditGridView

    '''<summary>
    '''ILiteral42 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral42 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''new_addcondition 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents new_addcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral43 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral43 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''new_editcondition 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents new_editcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral78 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral78 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''new_delcondition 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents new_delcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''new_btnGenerateSQL 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents new_btnGenerateSQL As Global.Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''UpdatePanel25 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents UpdatePanel25 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''new_qryfilter 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents new_qryfilter As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral79 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral79 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''add_gid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents add_gid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral80 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral80 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''add_formtype 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents add_formtype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral81 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral81 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''add_numonpage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents add_numonpage As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''ILiteral82 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral82 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel27 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents UpdatePanel27 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''add_parentpage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents add_parentpage As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral83 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral83 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''add_isfax 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents add_isfax As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''add_maintitle 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents add_maintitle As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''add_mtalign 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents add_mtalign As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral84 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral84 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel28 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents UpdatePanel28 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''add_formpage 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents add_formpage As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral85 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral85 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''add_addcondition 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents add_addcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral86 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral86 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''add_editcondition 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents add_editcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral87 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral87 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''add_delcondition 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents add_delcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''add_btnGenerateSQL 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents add_btnGenerateSQL As Global.Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''UpdatePanel30 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents UpdatePanel30 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''add_qryfilter 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents add_qryfilter As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''MasterGridQuery 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents MasterGridQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''MasterFormQuery 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents MasterFormQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DetailGridQuery 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DetailGridQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''DetailFormQuery 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DetailFormQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ReportQueryQuery 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ReportQueryQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ReportContentQuery 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ReportContentQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''BatchQueryQuery 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BatchQueryQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''BatchContentQuery 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BatchContentQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''TjReportQuery 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TjReportQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''BatchAllQuery 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents BatchAllQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''ReportAllQuery 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ReportAllQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''NewFormQuery 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents NewFormQuery As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''PostTag 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents PostTag As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''TabpageStatu 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TabpageStatu As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''allGid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents allGid As Global.Belneren.Web.UI.WebControls.iTextBox
End Class
