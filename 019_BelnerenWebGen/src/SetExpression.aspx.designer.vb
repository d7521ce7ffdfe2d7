Option Strict On
Option Explicit On


Partial Public Class SetExpression

    '''<summary>
    '''gid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents gid As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''ishowmt 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ishowmt As Global.Belneren.Web.UI.WebControls.iShowDialog
End Class
