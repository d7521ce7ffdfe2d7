Option Strict On
Option Explicit On


Partial Public Class gen01Form
    Inherits System.Web.UI.Page

    '''<summary>
    '''ILiteral59 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral59 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Iliteral60 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral60 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''maintitle2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents maintitle2 As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''mtStyles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mtStyles As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog1 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IShowDialog1 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''Iliteral61 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral61 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pagetitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pagetitle As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ptStyles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ptStyles As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog2 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IShowDialog2 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''Iliteral62 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral62 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pagenumberstyle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pagenumberstyle As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''pnStyles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pnStyles As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog3 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IShowDialog3 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''Iliteral63 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral63 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''makedatestyle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents makedatestyle As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''mdStyles control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents mdStyles As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog4 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IShowDialog4 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''gptitlestyle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gptitlestyle As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog5 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IShowDialog5 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''groupfooter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents groupfooter As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ishowgf control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ishowgf As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''gpdatastyle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents gpdatastyle As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog6 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IShowDialog6 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''totaltitle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents totaltitle As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ishowtt control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ishowtt As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''totalstyle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents totalstyle As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog7 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IShowDialog7 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''reportheader control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents reportheader As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''rphclassname control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rphclassname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''rphstyle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rphstyle As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''reportfooter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents reportfooter As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ishowrf control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ishowrf As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''rpfstyle control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rpfstyle As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''IShowDialog8 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents IShowDialog8 As Global.Belneren.Web.UI.WebControls.iShowDialog

    '''<summary>
    '''r_addcondition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents r_addcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''r_editcondition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents r_editcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''r_delcondition control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents r_delcondition As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''r_insertsql control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents r_insertsql As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''r_deletesql control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents r_deletesql As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Iliteral64 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral64 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''papersize control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents papersize As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral65 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral65 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''paperhv control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents paperhv As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''Iliteral66 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral66 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel20 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel20 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''paperwidth control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents paperwidth As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''Iliteral67 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral67 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''leftmargin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents leftmargin As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''Iliteral68 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral68 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''rightmargin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rightmargin As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''Iliteral69 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral69 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''UpdatePanel21 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents UpdatePanel21 As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''paperheight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents paperheight As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''Iliteral70 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral70 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''topmargin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents topmargin As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''Iliteral71 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral71 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''bottommargin control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents bottommargin As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''Iliteral72 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral72 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''numonpage control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents numonpage As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''Iliteral73 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral73 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''rowheight control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents rowheight As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''Iliteral74 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral74 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pagebreakgroupafter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents pagebreakgroupafter As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''Iliteral75 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents Iliteral75 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''timeout control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents timeout As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''ILiteral93 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral93 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''report_isfax control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents report_isfax As Global.Belneren.Web.UI.WebControls.iCheckBox

    '''<summary>
    '''ILiteral76 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral76 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''BtnExec control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents BtnExec As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''report_qryfilter control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents report_qryfilter As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''report_gid control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents report_gid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''upNew control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents upNew As Global.System.Web.UI.UpdatePanel

    '''<summary>
    '''ILiteral56 control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents ILiteral56 As Global.Belneren.Web.UI.WebControls.iLiteral
End Class
