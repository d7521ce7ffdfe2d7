Imports System
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls

''' <summary>
''' 页面类型
''' </summary>
''' <remarks></remarks>
Public Enum PageType
    ''' <summary>
    ''' The values are stored numbers, not declaration order, so they must not change. 1 to 21
    ''' are all used and 0 matches no member.
    ''' </summary>
    SingleLeftRight_A = 6 '单表格左右关联
    SingleLeftRight_B = 14 '单表格下节点
    SingleConvert_A = 1 '单表格内容例举
    SingleConvert_B = 16 '单表格内容显示
    SingleEditGrid = 19 '单表格内容编辑
    DoubleLeftRight_A = 7 '双表格左右联动   
    DoubleLeftRight_B = 10 '双表格左右单节点
    DoubleLeftRight_C = 11 '双表格左右联动 
    DoubleLeftRight_D = 17 '双表格左右
    DoubleConvert_A = 2 '双表格上下联动
    DoubleConvert_B = 9 '双表格上下列表-子表格
    DoubleConvert_C = 13 '双表格上下联动 
    DoubleConvert_D = 18 '双表格上下
    TabpeFormMul = 20 '多页签表格 
    TabpeFormSgl = 21 '单页签内容

    BatchWork = 3 '数据批处理
    ReportRs = 8 '分析报表-交叉表 
    ReportAnalysis = 4 '分析报表-普通 
    ReportNormal = 5 '普通报表 
    ReportCR = 15 '水晶报表
    TreeView = 12 '008-设备树形结构
End Enum

''' <summary>
''' 调用脚本方式
''' </summary>
''' <remarks></remarks>
Public Enum ScriptMode
    StartupScript = 0
    ClientScriptBlock = 1
End Enum

''' <summary>
''' 页面模式
''' </summary>
''' <remarks></remarks>
Public Enum PageMode
    ''' <summary>
    ''' NoSet is 0, so an unset page mode reads as NoSet.
    ''' </summary>
    NoSet = 0 '未设定
    Add = 1 '新增
    Edit = 2 '修改/查看
End Enum

'设定时统计方式为一个枚举，包含None、Sum、Avg、Count
Public Enum SubTotal
    None = 0
    Sum = 1
    Avg = 2
    Count = 3
End Enum

''' <summary>
''' 查询、保存和删除按钮的ID
''' </summary>
''' <remarks></remarks>
Public Enum iButtonID
    ''' <summary>
    ''' None is 0, the default for an unset button ID.
    ''' </summary>
    None = 0
    Query = 1
    Save = 2
    Run = 3
    ConfirmDel = 4
    FirstPage = 5
    PreviousPage = 6
    NextPage = 7
    LastPage = 8

    Copy = 9 '复制 ImageButton->ImageButtonGoBack

    AddNew = 10 '新建 ImageButton->ImageButtonAddNew
    Print = 11 '打印 HyperLink->HyperLinkPrint
    ExportPDF = 12 '导出pdf ImageButton->ImageButtonExportPDF
    ExportExcel = 13 '导出excel ImageButton->ImageButtonExportExcel
    ExportWord = 14 '导出word ImageButton->ImageButtonExportWord

End Enum

''' <summary>
''' 定义不同组件类型，设定组件属性时再使用
''' </summary>
''' <remarks></remarks>

Public Enum iControlType
    TextBox = 0 '文本框
    TextBoxDate = 1 '日期(有日历)
    TextBoxNumeric = 2 '数值
    ''' <summary>
    ''' TextBoxMonth is 10 even though it is listed early. Keep the numbers, not the order.
    ''' </summary>
    TextBoxMonth = 10 '月份
    CheckBox = 3 '复选按钮
    iSelectForm = 4 '页面检索选择
    HyperLink = 5 '超文本链接
    DropDownList = 6 '下拉列表
    DropDownInput = 7 '下拉输入
    Area = 8 '区域检索
    Label = 9 'label
    iSelectDate = 11 '时间范围
    ScriptButton = 12 '脚本输入按钮
    Hidden = 13 '隐藏控件
End Enum

''' <summary>
''' 定义列的数据类型，设定属性时再使用
''' </summary>
''' <remarks></remarks>
Public Enum iItemType
    ItemIsString = 0 '字符
    ItemIsNumeric = 1 '数值
    ItemIsDate = 2 '日期
    ItemIsMoney = 3 '小数
    ItemIsInt = 4 '整数
    ''' <summary>
    ''' The stored number is cents, so 1000 means 10.00.
    ''' </summary>
    ItemIsIntegerMoney = 5 '数值实际上是分(*100倍，1000代表10.00)
    ItemIsMonth = 6 '月份
End Enum

''' <summary>
''' The numbers differ from iItemType. ItemIsMonth is 0 here but 6 there, so never cast one to
''' the other.
''' </summary>
Public Enum iDateType
    ItemIsMonth = 0 '设定为月份
    ItemIsDate = 1 '设定为日期
End Enum

''' <summary>
''' ItemIsInt is 2 here but 4 in iItemType. Convert between them by name, not by value.
''' </summary>
Public Enum iNumericType
    ItemIsNumeric = 0 '设定为数值
    ItemIsMoney = 1 '设定为小数金额
    ItemIsInt = 2 '设定为整数
    ItemIsIntegerMoney = 3 '数值实际上是分(*100倍，1000代表10.00)
End Enum

Public Enum iDisplayType
    OnlyText = 0 '显示文本 
    OnlyValue = 1 '显示值
    TextAndValue = 2 '显示文本和值
End Enum

''' <summary>
''' 运行环境类型
''' </summary>
''' <remarks></remarks>
Public Enum iRunTimeType
    Debug = 0
    Release = 1
End Enum


''' <summary>
''' 定义不同的数据选择模式
''' </summary>
''' <remarks></remarks>
Public Enum iSelectMode
    RowSelect = 0 '整行选择
    CellSelect = 1 '仅用当前组件选择
End Enum

''' <summary>
''' 定义0和1组件的枚举，如：男和女，未仅用于显示和判断，最终仍会被转换为数值1或0；这里依次顺序的定义了不同的格式
''' </summary>
''' <remarks></remarks>
Public Enum iValueType
    ''' <summary>
    ''' Display formats only. The value is still turned into 1 or 0, and these numbers give the
    ''' order of the formats.
    ''' </summary>
    l0 = 0 '0和1
    YN = 1 'Y和N
    YesNo = 2 'Yes和No
    OnOff = 3 'On和Off
    TrueFalse = 4 'True和False
    OpenClose = 5 'Open和Close
End Enum

''' <summary>
''' 定义输出或渲染模式
''' </summary>
''' <remarks></remarks>
Public Enum iRenderMode
    Report = 0
    Export = 1 '输出为excel文本
    Link = 2 '输出为超文本连接
    Print = 3 '输出为打印模式，仅适用于部分cell中定义为超文本，这样输出时即便是输出到Excel一样可以点击
    View = 4 '输出为仅仅查看，所有cell均显示为label
    EasyUI = 5 '条件由网址传入(不显示条件表)

End Enum

Namespace UI.WebControls

    ''' <summary>
    ''' 定义Web组件中下拉菜单的类型
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DropDownItemType
        Normal = 0
        Separator = 1
    End Enum

End Namespace

Namespace BelnerenLicense
    ''' <summary>
    ''' OIS系统应用的模式，根据授权控制，包括高级版、运行版和开放运行版
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum iModelVersion
        ''' <summary>
        ''' Edition chosen by the licence and compared by these numbers.
        ''' </summary>
        Advance = 0 '完整Runtime环境，可以修改其中的组件
        Runtime = 1 '完整Runtime环境，不可修改
        OpenRuntime = 2 '精简的Runtime环境(如：不提供系统的右键菜单)
        RuntimeAndModify = 3 '不提供渲染为界面
        DEMO = 4 '019 GenSource 所比對的示範版(授權不會給出此值)
        VERSION_NO = 5 '019 gen01Grid 所比對的版本(授權不會給出此值)
    End Enum

End Namespace
