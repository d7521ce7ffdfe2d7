Option Strict On
Option Explicit On


Partial Public Class SpecTableg

    '''<summary>
    '''form1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它之前，请先将该字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents form1 As Global.System.Web.UI.HtmlControls.HtmlForm

    '''<summary>
    '''btn 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它之前，请先将该字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents btn As Global.Belneren.Web.UI.WebControls.iMasterGridToolBar

    '''<summary>
    '''ILiteral1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它之前，请先将该字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents ILiteral1 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''pid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它之前，请先将该字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents pid As Global.Belneren.Web.UI.WebControls.iDropDownList

    '''<summary>
    '''ILiteral2 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它之前，请先将该字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents ILiteral2 As Global.Belneren.Web.UI.WebControls.iLiteral

    '''<summary>
    '''tbid 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它之前，请先将该字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents tbid As Global.Belneren.Web.UI.WebControls.iTextBox

    '''<summary>
    '''Grid1 控件。
    '''</summary>
    '''<remarks>
    '''自动生成的字段。
    '''修改它之前，请先将该字段声明从设计器文件移到代码隐藏文件中。
    '''</remarks>
    Protected WithEvents Grid1 As Global.Belneren.Web.UI.WebControls.iDataGrid
End Class
