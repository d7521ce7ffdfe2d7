Option Strict On
Option Explicit On

Partial Public Class gen01PageSelectFields

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要在移除声明后对代码隐藏文件进行相应更改。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''ScriptManager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要在移除声明后对代码隐藏文件进行相应更改。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''tabid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要在移除声明后对代码隐藏文件进行相应更改。
    '''</remarks>
    Protected WithEvents tabid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''tabtitle 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要在移除声明后对代码隐藏文件进行相应更改。
    '''</remarks>
    Protected WithEvents tabtitle As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''tabnum 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要在移除声明后对代码隐藏文件进行相应更改。
    '''</remarks>
    Protected WithEvents tabnum As Global.Belneren.Web.UI.WebControls.iTextBoxNumeric

    '''<summary>
    '''btnCheck 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要在移除声明后对代码隐藏文件进行相应更改。
    '''</remarks>
    Protected WithEvents btnCheck As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''GridView1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要在移除声明后对代码隐藏文件进行相应更改。
    '''</remarks>
    Protected WithEvents GridView1 As Global.Belneren.Web.UI.WebControls.iGridView

    '''<summary>
    '''gid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要在移除声明后对代码隐藏文件进行相应更改。
    '''</remarks>
    Protected WithEvents gid As Global.Belneren.Web.UI.WebControls.iTextBox
End Class
