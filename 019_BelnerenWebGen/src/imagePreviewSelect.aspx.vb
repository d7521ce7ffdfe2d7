Imports System.IO
Imports Belneren.Web.Utility

Public Class imagePreviewSelect
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' srcf is the image URL, style hides the preview when there is no image, and downloadfile is
    ''' the link HTML; all three are set during first load.
    ''' </summary>
    Public srcf As String = ""
    Public style As String = ""
    Public downloadfile As String = ""

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        UploadBtn.Text = iMessage.GetString("imageUpload")
        If Not IsPostBack Then
            Dim imagefile As String = Request("imagefilename")
            ' The gid value is kept as "pgid" in ViewState, naming the image subfolder, and
            ' modelpgid prefixes uploaded file names, so both survive the upload postback.
            ViewState("pgid") = Request("gid")
            ViewState("modelpgid") = Request("modelpgid")
            ' The last non-empty entry wins, e.g. "a.png,b.png," gives srcname "b.png" and srcf
            ' "../GenSpecImage/<pgid>/b.png".
            Dim gfile() As String = Split(imagefile, ",")
            Dim srcname As String = ""
            For Each GensourceFile As String In gfile
                If GensourceFile <> "" Then
                    srcname = GensourceFile
                    GensourceFile = "../GenSpecImage/" + ViewState("pgid") + "/" + GensourceFile
                    srcf = System.Web.HttpUtility.HtmlAttributeEncode(GensourceFile)
                End If
            Next
            ' The preview is cleared when no name was given or the file is not on disk under
            ' GenSpecImage, which then hides it.
            If srcname = "" OrElse File.Exists(Request.PhysicalApplicationPath + "GenSpecImage" + "/" + ViewState("pgid") + "/" + srcname) = False Then
                srcf = ""
            End If
            If srcf = "" Then
                style = "style='display:none'"
            Else
                style = ""
            End If
            Dim p As String = "../GenSpecImage/" + ViewState("pgid") + "/" + srcname
            If style = "" Then
                ' The path is JavaScript-encoded for the quoted string, then
                ' HTML-attribute-encoded because it sits inside onclick; the link text shows the
                ' raw imagefilename value, HTML-encoded.
                downloadfile = "<a href=# onclick=""javascript:window.open('" & System.Web.HttpUtility.HtmlAttributeEncode(System.Web.HttpUtility.JavaScriptStringEncode(p)) & "')"">上传:" & System.Web.HttpUtility.HtmlEncode(imagefile) & "</a>"
            End If
        End If

    End Sub

    Private Sub InitializeComponent()

    End Sub

    Private Sub UploadBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles UploadBtn.Click
        Dim rs As String
        Dim ext As String = ""
        Dim filename As String = ""
        Try
            ' A content length of zero means no file was posted.
            If File1.PostedFile.ContentLength > 0 Then
                Dim pg As String = Request("imagefilename")
                If File1.PostedFile.FileName <> "" Then
                    ' The extension is the text after the last dot; a name with no dot yields the
                    ' whole name.
                    Dim tmp() As String = Split(File1.PostedFile.FileName, ".")
                    ext = tmp(tmp.Length - 1)
                End If
                ' The extension is checked against the image whitelist without regard to case.
                If Array.IndexOf(New String() {"jpg", "jpeg", "gif", "png", "bmp"}, ext.ToLower()) < 0 Then
                    Msgbox("Invalid file type")
                    Exit Sub
                End If
                ' The new name is modelpgid, an underscore, a 14-digit timestamp to the second,
                ' and the original extension.
                filename = ViewState("modelpgid") + "_" + Now.ToString("yyyyMMddHHmmss") + "." + ext
                Dim baseDir As String = Path.GetFullPath(Request.PhysicalApplicationPath + "GenSpecImage" + Path.DirectorySeparatorChar)
                Dim folder As String = Path.GetFullPath(Request.PhysicalApplicationPath + "GenSpecImage" + Path.DirectorySeparatorChar + ViewState("pgid") + Path.DirectorySeparatorChar)
                Dim myfile As String = Path.GetFullPath(folder + filename)
                ' Both paths are fully resolved first. The folder must lie under GenSpecImage, and
                ' the file's directory must equal that folder, otherwise the upload is refused.
                If Not folder.StartsWith(baseDir, StringComparison.OrdinalIgnoreCase) OrElse Not String.Equals(Path.GetDirectoryName(myfile) + Path.DirectorySeparatorChar, folder, StringComparison.OrdinalIgnoreCase) Then
                    Msgbox("Invalid file path")
                    Exit Sub
                End If
                If Directory.Exists(folder) = False Then
                    System.IO.Directory.CreateDirectory(folder)
                End If
                ' A file already holding the same name is replaced.
                If File.Exists(myfile) Then
                    File.Delete(myfile)
                End If
                File1.PostedFile.SaveAs(myfile)
            Else
                Msgbox("Please Select a file that you want to upload")
            End If

        Catch ex As Exception
            ' Any error is shown as an alert and returns before the ReturnV script is registered.
            Msgbox(ex.Message)
            Exit Sub
        End Try

        rs = "<script language=javascript> " & vbCrLf
        rs = rs & "  ReturnV(""" & filename & """);" & vbCrLf
        rs = rs & "</script>" & vbCrLf
        ' Msgbox uses the same type and key, "ShowMessage", and a second registration under one
        ' key is ignored. So when no file was posted, the earlier alert stays and ReturnV with an
        ' empty name is not added.
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "ShowMessage", rs)
    End Sub
    ''' <summary>
    ''' Registers a startup alert. The message is JavaScript-string-encoded so quotes and line
    ''' breaks in it cannot end the literal.
    ''' </summary>
    Private Sub Msgbox(ByVal inMsg As String)
        Dim rs As String
        rs = "<script language=javascript> " & vbCrLf
        rs = rs & "  var errmsg=""" & System.Web.HttpUtility.JavaScriptStringEncode(inMsg) & """;" & vbCrLf
        rs = rs & "  alert(errmsg);" & vbCrLf
        rs = rs & "</script>" & vbCrLf
        Page.ClientScript.RegisterStartupScript(Me.GetType(), "ShowMessage", rs)
    End Sub

End Class
