Namespace UI.WebControls

    ''' <summary>
    ''' 排除条件: the characters a text box refuses while typing. 1 to 5 are the codes of apfield
    ''' excludetype; 4 and 5 refuse the characters of ExcludeChars.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ExcludeType
        ''' <summary>
        ''' Because NoLimited is -1, an unset field defaults to 0, which is OnlyWords.
        ''' </summary>
        NoLimited = -1 'NoLimited 无限制
        OnlyWords = 0 'OnlyWords 只允许文字
        ExcludeWords = 1 'ExcludeWords 不允许文字和数字
        ExcludeChinese = 2 'ExcludeChinese 不允许中文
        ExcludeChinesePunctuation = 3 '不允许中文标点
        ExcludeChar = 4 '不允许ExcludeChars中的字符
        ExcludeCharList = 5 '不允许ExcludeChars中的多个字符
        OnlyNumeric = 6 'OnlyNumeric 只允许数字
        OnlyNormal = 7 'OnlyNormal 只能输入数字和文字
    End Enum

End Namespace
