Option Strict On
Option Explicit On

Partial Public Class genw_fieldg3

    '''<summary>
    '''Imagebutton1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Imagebutton1 As Global.System.Web.UI.WebControls.ImageButton

    '''<summary>
    '''MenuTable 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents MenuTable As Global.Belneren.Web.UI.WebControls.iTable

    '''<summary>
    '''GeneratePageLabel 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents GeneratePageLabel As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnrun 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btnrun As Global.Belneren.Web.UI.WebControls.iImageButton
End Class
