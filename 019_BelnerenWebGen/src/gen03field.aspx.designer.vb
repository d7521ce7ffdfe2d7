Option Strict On
Option Explicit On

Partial Public Class gen03field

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
    '''Iliteral13 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral13 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''bodyno control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bodyno As Global.Belneren.Web.UI.HtmlControls.iHtmlInputHidden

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
    '''fname control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fname As Global.Belneren.Web.UI.WebControls.iTextBox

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
    '''Iliteral16 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral16 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codeft control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents codeft As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral26 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral26 As Global.Belneren.Web.UI.WebControls.iLiteral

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
    '''Iliteral6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral6 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''fieldtype control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents fieldtype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral7 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''extbname control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents extbname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''databasetype control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents databasetype As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral9 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral9 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''titleClassName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents titleClassName As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral10 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral10 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''titleStyles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents titleStyles As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral11 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral11 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''dataClassName control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dataClassName As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral12 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral12 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''dataStyles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents dataStyles As Global.Belneren.Web.UI.WebControls.iTextBox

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
    '''isorder control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents isorder As Global.Belneren.Web.UI.WebControls.iRadioButtonList

    '''<summary>
    '''Iliteral14 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral14 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Isquery control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Isquery As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral15 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral15 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codeqr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents codeqr As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral25 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral25 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''nextlevellink control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents nextlevellink As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''isdisplayqr control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents isdisplayqr As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral17 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral17 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codedf control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents codedf As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''autopb control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents autopb As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''changeby control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents changeby As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''AllowNull control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents AllowNull As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral18 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral18 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''definedf control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents definedf As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral19 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral19 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''datatextd control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents datatextd As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral20 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral20 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''datavalued control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents datavalued As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''isblankD control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents isblankD As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral21 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral21 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''DDLConditions control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents DDLConditions As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral22 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral22 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral23 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral23 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''datatextl control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents datatextl As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral24 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral24 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''JoinConditions control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents JoinConditions As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral27 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral27 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral28 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral28 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''forproperty control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents forproperty As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral29 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral29 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral30 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral30 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral31 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral31 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''forefunction control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents forefunction As Global.Belneren.Web.UI.WebControls.iDropDownList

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
    '''msgval control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents msgval As Global.Belneren.Web.UI.WebControls.iTextBox
End Class
