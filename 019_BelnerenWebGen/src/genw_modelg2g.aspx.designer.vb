Option Strict On
Option Explicit On


Partial Public Class genw_modelg2g

    '''<summary>
    '''MenuTable control.
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents MenuTable As Global.Belneren.Web.UI.WebControls.iTable

    '''<summary>
    '''Btn1 control.
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Btn1 As Global.System.Web.UI.WebControls.Button


End Class
