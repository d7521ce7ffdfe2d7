Partial Public Class gen02modelg

    '''<summary>
    '''form1 control.
    '''</summary>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''btn control.
    '''</summary>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iMasterFormToolBar

    '''<summary>
    '''Panel1 control.
    '''</summary>
    Protected WithEvents Panel1 As Global.Belneren.Web.UI.WebControls.iPanel

    '''<summary>
    '''ILiteral1 control.
    '''</summary>
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''gid control.
    '''</summary>
    Protected WithEvents gid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral2 control.
    '''</summary>
    Protected WithEvents ILiteral2 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pid control.
    '''</summary>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''formtype control.
    '''</summary>
    Protected WithEvents formtype As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral3 control.
    '''</summary>
    Protected WithEvents ILiteral3 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pgid control.
    '''</summary>
    Protected WithEvents pgid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''numonpage control.
    '''</summary>
    Protected WithEvents numonpage As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''qryfilter control.
    '''</summary>
    Protected WithEvents qryfilter As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral7 control.
    '''</summary>
    Protected WithEvents ILiteral7 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''tbname control.
    '''</summary>
    Protected WithEvents tbname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''otbname control.
    '''</summary>
    Protected WithEvents otbname As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral4 control.
    '''</summary>
    Protected WithEvents ILiteral4 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''ILiteral8 control.
    '''</summary>
    Protected WithEvents ILiteral8 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''ILiteral9 control.
    '''</summary>
    Protected WithEvents ILiteral9 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''fid1 control.
    '''</summary>
    Protected WithEvents fid1 As Global.Belneren.Web.UI.WebControls.iListBox

    '''<summary>
    '''DeletedID1 control.
    '''</summary>
    Protected WithEvents DeletedID1 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''selectedValue1 control.
    '''</summary>
    Protected WithEvents selectedValue1 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''fid2 control.
    '''</summary>
    Protected WithEvents fid2 As Global.Belneren.Web.UI.WebControls.iListBox

    '''<summary>
    '''ILiteral11 control.
    '''</summary>
    Protected WithEvents ILiteral11 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''ILiteral5 control.
    '''</summary>
    Protected WithEvents ILiteral5 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''ILiteral10 control.
    '''</summary>
    Protected WithEvents ILiteral10 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''fid3 control.
    '''</summary>
    Protected WithEvents fid3 As Global.Belneren.Web.UI.WebControls.iListBox

    '''<summary>
    '''DeletedID2 control.
    '''</summary>
    Protected WithEvents DeletedID2 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''selectedValue2 control.
    '''</summary>
    Protected WithEvents selectedValue2 As Global.System.Web.UI.HtmlControls.HtmlInputHidden

    '''<summary>
    '''fid4 control.
    '''</summary>
    Protected WithEvents fid4 As Global.Belneren.Web.UI.WebControls.iListBox

    '''<summary>
    '''btnSave control.
    '''</summary>
    Protected WithEvents btnSave As Global.Belneren.Web.UI.WebControls.iButton
End Class
