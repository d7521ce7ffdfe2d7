Option Strict On
Option Explicit On


Partial Public Class GEN0201bf

    '''<summary>
    '''Form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''btn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iDetailFormToolBar

    '''<summary>
    '''Panel1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Panel1 As Global.Belneren.Web.UI.WebControls.iPanel

    '''<summary>
    '''ILiteral17 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral17 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''porder 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents porder As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ILiteral1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''codetype 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents codetype As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral2 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''memo 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents memo As Global.Belneren.Web.UI.WebControls.iHtmlEditor

    '''<summary>
    '''ILiteral3 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral3 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''imagepath 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents imagepath As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''FileUpload 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents FileUpload As Global.System.Web.UI.HtmlControls.HtmlInputFile

    '''<summary>
    '''UploadBtn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents UploadBtn As Global.Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''DeleteBtn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents DeleteBtn As Global.Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''pgid2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pgid2 As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''bodyno 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents bodyno As Global.Belneren.Web.UI.WebControls.iTextBox
End Class
