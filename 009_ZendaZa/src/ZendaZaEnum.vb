''' <summary>
''' 产品版本：注册表 MainVersion 为 adv 时是 Advance，否则是 Runtime
''' </summary>
Public Enum iModelVersion
    Advance = 0 '完整Runtime环境，可以修改其中的组件
    Runtime = 1 '完整Runtime环境，不可修改
End Enum

''' <summary>
''' 设置档 LanguageType：CN、TW，其他为英文
''' </summary>
Public Enum iLanguageType
    ChineseSimplifed
    ChineseTraditional
    EngLish
End Enum

''' <summary>
''' aplist.xml 中的资料表(DataSchema.GetDataTable)
''' </summary>
Public Enum Tables
    APProduct
    Projects
    Products
End Enum
