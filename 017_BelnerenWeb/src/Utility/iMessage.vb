' Looks up localized text for ASP.NET pages and writes messages to pages and log files. String
' lookups read per-language Resource.xml files into Hashtables held in HttpRuntime.Cache with a
' dependency on the file, while titles come from language rows through
' iXmlProvider.SelectDataRowsLanguage. The language normally comes from defaultCulture, so it
' follows the signed-in user when the multilanguage setting is on. Outside an HTTP request most
' lookups return the key or default unchanged, and alerts and constants reach the browser as
' registered script blocks.
Imports System.ComponentModel
Imports System.Web.UI

Namespace Utility
Public NotInheritable Class iMessage
    ''' <summary>
    ''' The private constructor keeps the class from being instantiated; every member is shared.
    ''' </summary>
    Private Sub New()
    End Sub

    Public Shared ReadOnly Property CurrentCultureName() As String
        Get
            Return Threading.Thread.CurrentThread.CurrentCulture.Name
        End Get
    End Property
#Region "公共常量信息"
    Public Shared ReadOnly Property Colon() As String
        Get
            Return GetString("colon")
        End Get
    End Property
#End Region

#Region "多语-表头"
    <Description("Get a default language title by setting of config,has a default value")> _
    Public Shared Function GetTitle(ByVal key As Object, ByVal defaultValue As String) As String
        If System.Web.HttpContext.Current Is Nothing Then Return defaultValue
        If SystemSettings.isMultilanguage = True Then
            Dim LanguaeType As String = defaultCulture
            ' The culture is lowercased before the lookup, e.g. zh-CN is looked up as zh-cn.
            LanguaeType = LCase(LanguaeType)
            Return GetTitle(key, LanguaeType, defaultValue)
        Else
            Return defaultValue
        End If
    End Function

    ''' <summary>
    ''' Unlike the two-argument overload, this one looks up the title even when the multilanguage
    ''' setting is off, and falls back to the key itself.
    ''' </summary>
    <Description("Get a default language title by setting of config,no defaultValue")> _
    Public Shared Function GetTitle(ByVal key As Object) As String
        If System.Web.HttpContext.Current Is Nothing Then Return key
        If key Is Nothing Or IsDBNull(key) Then Return key
        Dim LanguaeType As String = defaultCulture
        LanguaeType = LCase(LanguaeType)
        Return GetTitle(key, LanguaeType, key)
    End Function

    <Description("LanguageType is zh-cn,zh-tw,eu-us")> _
    Public Shared Function GetTitle(ByVal key As Object, ByVal LanguageType As String, ByVal defaultValue As String) As String
        If System.Web.HttpContext.Current Is Nothing Then Return defaultValue
        If key Is Nothing Or IsDBNull(key) Then Return defaultValue

        Dim value As String = defaultValue

        ' Single quotes in the key are doubled so the filter stays valid, e.g. O'Brien becomes
        ' lgkey='O''Brien'. The first matching row supplies the value; with no match defaultValue
        ' is returned.
        Dim drs() As DataRow = DataAccess.iXmlProvider.SelectDataRowsLanguage("lgtype='" + LanguageType + "' and lgkey='" + Replace(CStr(key), "'", "''") + "'")
        If drs.Length > 0 Then
            value = drs(0).Item("lgvalue")
        End If
        drs = Nothing
        Return value
    End Function
#End Region

#Region "多语-语言类型"
    ''' <summary>
    ''' Returns the configured default culture unless there is a request, the multilanguage setting
    ''' is on and the user is authenticated; then iUserInfo.LanguageType is used, falling back to
    ''' the default if reading it throws.
    ''' </summary>
    Public Shared ReadOnly Property defaultCulture() As String
        Get
            If System.Web.HttpContext.Current Is Nothing Then Return Configuration.GetConfig().DefaultCultureName
            If SystemSettings.isMultilanguage = True Then
                If Not System.Web.HttpContext.Current.User.Identity.IsAuthenticated Then
                    Return Configuration.GetConfig().DefaultCultureName
                Else
                    Try
                        Return iUserInfo.LanguageType
                    Catch ex As Exception
                        Return Configuration.GetConfig().DefaultCultureName
                    End Try
                End If
            Else
                Return Configuration.GetConfig().DefaultCultureName
            End If

        End Get
    End Property
#End Region

#Region "格式化字符串"
    ''' <summary>
    ''' Formats the resource text with args, e.g. a resource "Saved {0} rows" with "3" gives "Saved
    ''' 3 rows". A call with only the key binds to the one-argument GetString below, not to this
    ''' overload.
    ''' </summary>
    Public Shared Function GetString(ByVal key As String, ByVal ParamArray args As String()) As String
        Return String.Format(GetString(key), args)
    End Function
#End Region

#Region "Get Localized Resource String"

    ''' <summary>
    ''' Reads the key from the cached Hashtable for LanguageType. A missing key is stored as ""
    ''' before the exception is thrown, so the first request for it throws and later ones return ""
    ''' without throwing, until the cache entry is reloaded.
    ''' </summary>
    Public Shared Function GetStringLanguage(ByVal key As String, ByVal LanguageType As String) As String
        If System.Web.HttpContext.Current Is Nothing Then Return key
        If key Is Nothing OrElse key = "" Then Return ""

        Dim resource As Collections.Hashtable = GetResource(LanguageType)

        SyncLock resource.SyncRoot
            If resource(key) Is Nothing Then
                ' Avoid inserting autogen no translated values to resource xml
                resource(key) = String.Empty
                Throw New ApplicationException("Resource value not found for key: " & key)
            End If
        End SyncLock

        Return CType(resource(key), String)
    End Function

    Public Shared Function GetString(ByVal key As String) As String
        Return GetStringLanguage(key, defaultCulture)
    End Function

    Private Shared Function GetResource() As System.Collections.Hashtable
        Return GetResource(defaultCulture)
    End Function

    ''' <summary>
    ''' The cache key pairs the requested language with the thread's current culture, e.g.
    ''' Localization:zh-cn:en-US, so one language is loaded and cached separately for each thread
    ''' culture.
    ''' </summary>
    Private Shared Function GetResource(ByVal _LanguageType As String) As System.Collections.Hashtable
        Dim currentCulture As String = CurrentCultureName

        ' Try to find the requested resource in the app cache
        ' HttpRuntime.Cache expiries should be used to relaod to resource upon a flat file update

        Dim cacheKey As String = "Localization:" & _LanguageType & ":" & currentCulture

        If System.Web.HttpRuntime.Cache(cacheKey) Is Nothing Then
            ' If resource didn't get added to cache, load it from file
            Dim resource As New Hashtable
            LoadResource(resource, _LanguageType, cacheKey)
        End If
        Return DirectCast(System.Web.HttpRuntime.Cache(cacheKey), Hashtable)
    End Function

    ''' <summary>
    ''' Returns LanguageFilePath/culture/Resource.xml from the configuration if that file exists,
    ''' otherwise the path under SavePath/Language/culture, without checking that the second file
    ''' exists.
    ''' </summary>
    Public Shared Function SystemLanguagePath(ByVal culture As String) As String
        Dim resourceFilePath As String = IO.Path.Combine(Configuration.GetConfig().LanguageFilePath, culture, "Resource.xml")
        If Not System.IO.File.Exists(resourceFilePath) Then
            resourceFilePath = IO.Path.Combine(Belneren.Web.DataAccess.iXmlProvider.SavePath, "Language/" + culture + "/Resource.xml")
        End If
        Return resourceFilePath
    End Function

    Private Shared Sub LoadResource(ByVal resource As Collections.Hashtable, ByVal culture As String, ByVal cacheKey As String)
        ' An empty culture loads the configured default culture's file, but the cache key keeps
        ' the empty language, e.g. Localization::en-US.
        If culture = "" Then culture = Configuration.GetConfig().DefaultCultureName
        Dim resourceFilePath As String = IO.Path.Combine(Configuration.GetConfig().LanguageFilePath, culture, "Resource.xml")
        If Not System.IO.File.Exists(resourceFilePath) Then
            resourceFilePath = IO.Path.Combine(Belneren.Web.DataAccess.iXmlProvider.SavePath, "Language/" + culture + "/Resource.xml")
        End If

        ' Load the resource xml file 
        Dim xmlDoc As New System.Xml.XmlDocument
        ' Load throws if neither candidate file exists, and then nothing is cached.
        xmlDoc.Load(resourceFilePath)

        ' Each non-comment child of the root Resource element maps its name attribute to its inner
        ' text; a later duplicate name overwrites an earlier one. The cache entry added below has
        ' no absolute or sliding expiry and is dropped when the file changes.
        For Each node As System.Xml.XmlNode In xmlDoc.SelectSingleNode("Resource")
            If Not node.NodeType = System.Xml.XmlNodeType.Comment Then
                resource(node.Attributes("name").Value) = node.InnerText
            End If
        Next

        ' Add the resource to the app cache on first load up
        System.Web.HttpRuntime.Cache.Insert(cacheKey, resource, New System.Web.Caching.CacheDependency(resourceFilePath), DateTime.MaxValue, TimeSpan.Zero)
    End Sub
#End Region

#Region "Format Conversion"
    ' Format Conversion
    Public Shared Function LangTranslation(ByVal str As String) As String
        ' Converts only when the LangTranslation app setting is "1" and the browser sent
        ' languages, using the first one: zh-cn gives Simplified and zh-tw Traditional Chinese
        ' through StrConv, e.g. an Accept-Language of zh-TW,zh gives Traditional. It reads
        ' HttpContext.Current, so it needs a request.
        If Not str Is Nothing Then
            If System.Configuration.ConfigurationManager.AppSettings.Item("LangTranslation") = "1" Then
                If Not System.Web.HttpContext.Current.Request.UserLanguages Is Nothing Then
                    If System.Web.HttpContext.Current.Request.UserLanguages(0).ToLower = "zh-cn" Then
                        Return StrConv(str, VbStrConv.SimplifiedChinese)
                    ElseIf System.Web.HttpContext.Current.Request.UserLanguages(0).ToLower = "zh-tw" Then
                        Return StrConv(str, VbStrConv.TraditionalChinese)
                    End If
                End If
            End If
        End If

        Return str
    End Function

    Public Shared Function LangTranslation(ByVal str As String, ByVal isConv As Boolean) As String
        ' Same as the one-argument overload, except that isConv replaces the LangTranslation app
        ' setting as the switch.
        If Not str Is Nothing Then
            If isConv Then
                If Not System.Web.HttpContext.Current.Request.UserLanguages Is Nothing Then
                    If System.Web.HttpContext.Current.Request.UserLanguages(0).ToLower = "zh-cn" Then
                        Return StrConv(str, VbStrConv.SimplifiedChinese)
                    ElseIf System.Web.HttpContext.Current.Request.UserLanguages(0).ToLower = "zh-tw" Then
                        Return StrConv(str, VbStrConv.TraditionalChinese)
                    End If
                End If
            End If
        End If

        Return str
    End Function
#End Region

#Region "Error Log"
    ''' <summary>
    ''' use .xml
    ''' </summary>
    ' One writer at a time: Append seeks to the end and writes there, so requests writing at once
    ' overwrote each other's entries.
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.Synchronized)> _
    Public Shared Sub ErrMsgLog(ByVal err As String, ByVal errType As String)
        ' Each call appends one Log fragment with date, time, the message in CDATA and the type to
        ' common/tmp/Log/yyyyMMdd.xml; the fragments follow one another with no enclosing root
        ' element. Failures are swallowed.
        Try
            Dim savePath As String = Belneren.Web.DataAccess.iXmlProvider.SavePath
            Dim formatXml As String = "<Log><ddate>{0}</ddate><dtime>{1}</dtime><message><![CDATA[{2}]]></message><logtype>{3}</logtype></Log>"
            Dim path As String = IO.Path.Combine(savePath, "common/tmp/Log/")
            If IO.Directory.Exists(path) = False Then IO.Directory.CreateDirectory(path)
            path = IO.Path.Combine(savePath, "common/tmp/Log/" + Now.ToString("yyyyMMdd") + ".xml")
            Dim fs As New IO.FileStream(path, IO.FileMode.Append, IO.FileAccess.Write, IO.FileShare.Write)
            Dim sw As New IO.StreamWriter(fs, System.Text.Encoding.UTF8)
            ' The date is formatted with dashes and then changed to slashes because a / in a
            ' custom format would be replaced by the culture's date separator; this way the stored
            ' date always reads yyyy/MM/dd.
            Dim xmlCnt As String = String.Format(formatXml, System.DateTime.Now.ToString("yyyy-MM-dd").Replace("-", "/"), System.DateTime.Now.ToString("HH:mm:ss"), err, errType)
            sw.Write(xmlCnt)
            sw.Close()
            sw.Dispose()
            fs.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' use .log
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.Synchronized)> _
    Public Shared Sub ErrMsgLog(ByVal err As String)
        ' write error log
        Dim savePath As String = Belneren.Web.DataAccess.iXmlProvider.SavePath
        ' Writes a block framed by star lines with the local time and the message to
        ' common/tmp/yyyyMMdd.log, then also logs it as an XML entry of type err. Unlike the XML
        ' overload it has no Try and creates no folder, so a missing common/tmp folder or an IO
        ' error reaches the caller.
        Dim path As String = IO.Path.Combine(savePath, "common/tmp/" + Now.ToString("yyyyMMdd") + ".log")
        Dim fs As New IO.FileStream(path, IO.FileMode.Append, IO.FileAccess.Write, IO.FileShare.Write)
        Dim sw As New IO.StreamWriter(fs)
        Dim msg As String = "****************************************************************************************************" + vbCrLf
        msg += Now.ToString & ":" + vbCrLf
        msg += err.ToString + vbCrLf
        msg += "****************************************************************************************************" + vbCrLf
        sw.WriteLine(msg)
        sw.Close()
        fs.Close()

        ' Both overloads lock on the class; the lock is re-entrant, so calling the other
        ' synchronized overload here does not block.
        ErrMsgLog(err, "err")
    End Sub

#End Region

#Region "MsgBox"
    Public Shared Sub MsgBox(ByVal OwnerPage As Page, ByVal MsgString As String, ByVal OtherScript As String, ByVal ScriptControl As Control)
        Dim js As String = vbCrLf
        ' The order matters: doubled backslashes are collapsed first, then every backslash is
        ' doubled, then quotes and line breaks are escaped. Example: a\\b becomes a\b, then a\\b. This
        ' lets the text sit inside a JavaScript double-quoted string.
        MsgString = Replace(MsgString, "\\", "\")
        MsgString = Replace(MsgString, "\", "\\")
        MsgString = Replace(MsgString, """", "\""")
        ' vbCrLf is replaced before vbLf and vbCr, so a Windows line break becomes one \n rather
        ' than two.
        MsgString = Replace(MsgString, vbCrLf, "\n")
        MsgString = Replace(MsgString, vbLf, "\n")
        MsgString = Replace(MsgString, vbCr, "\n")

        Dim rd As New Random
        ' The random number gives the page variable its own name, e.g. errmsg1804289383, so
        ' several alerts on one page normally use separate variables.
        Dim NumStr As String = rd.Next.ToString

        ' The variable is declared empty first, so if the assignment inside try fails the alert
        ' still runs with an empty message; OtherScript runs after the alert is closed.
        js += "var errmsg" & NumStr & "=""""" & vbCrLf
        js += "try{" & vbCrLf
        js += "  errmsg" & NumStr & "=""" & MsgString & """" & vbCrLf
        js += "}catch(e){}" & vbCrLf
        js += "alert(errmsg" & NumStr & ")" & vbCrLf
        js += OtherScript & vbCrLf
        ' The registration key gets a fresh unique id plus the message length. Each call then
        ' registers its own block instead of being dropped as a duplicate key.
        NumStr = Guid.NewGuid().ToString("N") & "_" & MsgString.Length.ToString
        ' With a ScriptControl the script is registered through ScriptManager, which also delivers
        ' it on partial-page updates; otherwise the page's ClientScript is used. True wraps the
        ' block in script tags.
        If ScriptControl Is Nothing Then
            OwnerPage.ClientScript.RegisterStartupScript(GetType(String), NumStr, js, True)
        Else
            ScriptManager.RegisterStartupScript(ScriptControl, GetType(String), NumStr, js, True)
        End If
    End Sub

    Public Shared Sub MsgBox(ByVal OwnerPage As Page, ByVal MsgString As String)
        MsgBox(OwnerPage, MsgString, "", Nothing)
    End Sub

    Public Shared Sub MsgBox(ByVal OwnerPage As Page, ByVal MsgString As String, ByVal OtherScript As String)
        MsgBox(OwnerPage, MsgString, OtherScript, Nothing)
    End Sub

    ''' <summary>
    ''' MsgNo is a resource key whose text is formatted with otherMsg as {0}, then shown through
    ''' MsgBox.
    ''' </summary>
    Public Shared Sub ShowMessage(ByVal OwnerPage As Page, ByVal MsgNo As String, Optional ByVal otherMsg As String = "", Optional ByVal OtherScript As String = "")
        MsgBox(OwnerPage, GetString(MsgNo, otherMsg), OtherScript)
    End Sub

#End Region

    ''' <summary>
    ''' Defines global JavaScript variables from resource strings, the client IP, the displayalertbg
    ''' setting and the HelpUrl app setting. The block is registered under the fixed key
    ''' SystemConst, so a second call for the same page adds nothing; any missing resource key
    ''' throws from GetString.
    ''' </summary>
    Public Shared Sub RegisterSystemConst(ByVal OwnerPage As Page)
        Dim js As String = ""
        js += "var Const_NotSave=""" & GetString("NotSave") & """;" + vbCrLf
        js += "var Const_Opened=""" & GetString("Opened") & """;" + vbCrLf
        js += "var Const_ConfirmMsg1=""" & GetString("ConfirmMsg1") & """;" + vbCrLf
        js += "var Const_ConfirmMsg2=""" & GetString("ConfirmMsg2") & """;" + vbCrLf
        js += "var Const_ConfirmMsg3=""" & GetString("ConfirmMsg3") & """;" + vbCrLf
        js += "var Const_ClientIP = """ & System.Web.HttpContext.Current.Request.UserHostAddress & """;" + vbCrLf
        js += "var Const_DisplayAlertBG = """ & SystemSettings.GetSetting("displayalertbg") & """;" + vbCrLf
        js += "var HelpUrl = """ & System.Configuration.ConfigurationManager.AppSettings("HelpUrl") & """;" + vbCrLf
        js += "var Const_CloseWindowConfirm = """ & GetString("Close_Window_Confirm") & """;" + vbCrLf
        js += "var Const_EIS_MainMenu_Logout = """ & GetString("EIS_Logout") & """;" + vbCrLf

        js += "var CONST_AllowNull=""" & GetString("Content_Mandatory") & """;" + vbCrLf
        js += "var CONST_Wrong_Date_Format=""" & GetString("Wrong_Date_Format") & """;" + vbCrLf
        js += "var CONST_Wrong_Month_Format=""" & GetString("Wrong_Month_Format") & """;" + vbCrLf
        js += "var CONST_Must_Numeric=""" & GetString("Must_Numeric") & """;" + vbCrLf
        js += "var CONST_Must_Precision=""" & GetString("Must_Precision") & """;" + vbCrLf
        OwnerPage.ClientScript.RegisterClientScriptBlock(GetType(String), "SystemConst", js, True)
    End Sub
End Class
End Namespace
