Option Strict On
Option Explicit On


Partial Public Class gen09fieldgf

    '''<summary>
    '''form1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ScriptManager1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''btn control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iMasterFormToolBar

    '''<summary>
    '''Panel1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Panel1 As Global.Belneren.Web.UI.WebControls.iPanel

    '''<summary>
    '''ILiteral1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral2 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pgid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral3 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''gid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral4 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''fid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral5 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''IsDisplayTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IsDisplayTitle As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''fname control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ishow control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ishow As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''titlekey1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents titlekey1 As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral8 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''porder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents porder As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral6 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codeft control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents codeft As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral30 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral30 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel1 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''displaytype control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents displaytype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''databasetype control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents databasetype As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''maxLengthTitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents maxLengthTitle As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''ILiteral12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral12 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''maxLengthData control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents maxLengthData As Global.System.Web.UI.HtmlControls.HtmlGenericControl

    '''<summary>
    '''maxlength control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents maxlength As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''Iliteral10 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral10 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''excludetype control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents excludetype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral13 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral13 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''excludechars control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents excludechars As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral7 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''fieldtype control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fieldtype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ITextBox1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ITextBox1 As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral49 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral49 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''precision control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents precision As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''separator control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents separator As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''isorder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents isorder As Global.Belneren.Web.UI.WebControls.iRadioButtonList

    '''<summary>
    '''AllowNull control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AllowNull As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''IsDisplay control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IsDisplay As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''isdisable control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents isdisable As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''autopb control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents autopb As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''autopbDia control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents autopbDia As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''isprint control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents isprint As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''isSaveAdd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents isSaveAdd As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''isSaveEdit control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents isSaveEdit As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral11 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral11 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''titleStyles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents titleStyles As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IShowDialog1 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''Iliteral14 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral14 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''dataStyles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dataStyles As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IShowDialog2 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''Iliteral15 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral15 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''fieldtip control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fieldtip As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ishow3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ishow3 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''titlekey3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents titlekey3 As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral31 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral31 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''memo control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents memo As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral16 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral16 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''extbname control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents extbname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral17 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral17 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''datatextd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents datatextd As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''isblankD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents isblankD As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral18 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral18 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''datavalued control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents datavalued As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral19 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral19 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''DDLConditions control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DDLConditions As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral32 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral32 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral33 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral33 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''datatextl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents datatextl As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral34 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral34 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''JoinConditions control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents JoinConditions As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral22 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral22 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral20 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral20 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codedf control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents codedf As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''insertdf control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents insertdf As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''updatedf control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents updatedf As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''alwaysdf control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents alwaysdf As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''changeby control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents changeby As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''changeByDia control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents changeByDia As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''Iliteral21 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral21 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''definedf control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents definedf As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral24 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral24 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''forproperty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents forproperty As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral26 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral26 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral25 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral25 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral27 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral27 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''forefunction control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents forefunction As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral28 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral28 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral29 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral29 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''msgval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents msgval As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral36 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral36 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''forefunctionhead control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents forefunctionhead As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral35 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral35 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral9 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''IShowDialog3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IShowDialog3 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''pagetype control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pagetype As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''msgvalhead control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents msgvalhead As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''setjavascript control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents setjavascript As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''bodyno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bodyno As Global.Belneren.Web.UI.HtmlControls.iHtmlInputHidden

    '''<summary>
    '''btnSave control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnSave As Global.Belneren.Web.UI.WebControls.iButton
End Class
