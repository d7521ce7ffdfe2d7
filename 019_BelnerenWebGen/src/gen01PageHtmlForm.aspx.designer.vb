Option Strict On
Option Explicit On


Partial Public Class gen01PageHtmlForm

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要在移除声明后对代码隐藏文件进行相应更改。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''document 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要在移除声明后对代码隐藏文件进行相应更改。
    '''</remarks>
    Protected WithEvents document As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''btnSave 控件。
    '''</summary>
    '''<remarks>
    '''自动生成。
    '''修改它将需要在移除声明后对代码隐藏文件进行相应更改。
    '''</remarks>
    Protected WithEvents btnSave As Global.System.Web.UI.WebControls.Button
End Class
