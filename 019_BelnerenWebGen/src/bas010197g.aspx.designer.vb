Option Strict On
Option Explicit On


Partial Public Class bas010197g

    '''<summary>
    '''ScriptManager1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ScriptManager1 As Global.System.Web.UI.ScriptManager

    '''<summary>
    '''btn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iMasterGridToolBar

    '''<summary>
    '''ILiteral1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ILiteral2 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''Tbid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Tbid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''ImportBtn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents ImportBtn As Global.Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''PrintSelectBtn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents PrintSelectBtn As Global.Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''PrintAllBtn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents PrintAllBtn As Global.Belneren.Web.UI.WebControls.iButton

    '''<summary>
    '''Grid1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents Grid1 As Global.Belneren.Web.UI.WebControls.iDataGrid

    '''<summary>
    '''TableRP 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''若要进行修改，请将字段声明从设计器文件移到代码隐藏文件。
    '''</remarks>
    Protected WithEvents TableRP As Global.System.Web.UI.WebControls.Repeater
End Class
