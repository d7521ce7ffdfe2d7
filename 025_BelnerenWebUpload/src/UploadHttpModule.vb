Imports System
Imports System.Reflection
Imports System.Web
Imports System.IO
Imports System.Text

''' <summary>
''' HTTP module that intercepts multipart/form-data posts at BeginRequest. It streams each file part
''' into TempUpload/&lt;guid&gt;/&lt;index&gt; on disk and collects every other byte in brequest. It
''' then swaps brequest in as the request body, so ASP.NET parses the form fields without the file
''' contents. The parse state in the fields below is reset at the start of each upload request and
''' carried across the GetFile calls for that request's chunks.
''' </summary>
Public Class UploadHttpModule
    Implements IHttpModule
    Private eContentEncode As Encoding

    ''' <summary>
    ''' True while GetFile is looking for the next file part's headers; False while it is inside a
    ''' file part whose closing boundary has not yet arrived.
    ''' </summary>
    Private bReadDataFinished As Boolean = True

    Private app As HttpApplication
    ''' <summary>
    ''' bboundary is CRLF + "--" + token and bendboundary the same with "--" appended; brequest
    ''' gathers the non-file bytes; temp holds the tail of one chunk, which is prepended to the next
    ''' so that a tag split between chunks can still be matched.
    ''' </summary>
    Private bboundary, bendboundary, brequest, temp As Byte()

    ''' <summary>
    ''' Number of file parts seen in this request; it names both the temp file and the key in
    ''' UploadFileInfo's name map.
    ''' </summary>
    Private iFileIndex As Integer

    Public Sub Init(ByVal application As HttpApplication) Implements IHttpModule.Init
        AddHandler application.BeginRequest, AddressOf Me.Application_BeginRequest
    End Sub

    Private Sub WriteLog(ByVal errString As String)
    End Sub

    Private Sub Application_BeginRequest(ByVal sender As [Object], ByVal e As EventArgs)
        app = TryCast(sender, HttpApplication)
        If app Is Nothing Then
            Return
        End If


        If Not IsUploadRequest(app.Request) Then
            Return
        End If


        Dim bData As Byte()
        ' Bytes requested per ReadEntityBody call after the preloaded block.
        Dim BlockSize As Integer = 7600
        Dim iLength As Integer
        Dim iReadedLength As Integer
        bReadDataFinished = True


        iLength = app.Request.ContentLength


        Dim workerRequest As HttpWorkerRequest = GetWorkerRequest(app.Context)
        eContentEncode = app.Request.ContentEncoding
        ' Bytes the server has already read; the UploadID field has to be inside them, or the
        ' cache lookup below has no key.
        bData = workerRequest.GetPreloadedEntityBody()
        bboundary = GetMultipartBoundary(app.Request.ContentType)
        bendboundary = GetEndBoundary(app.Request.ContentType)
        temp = Nothing
        brequest = Nothing
        iFileIndex = 0
        If bData Is Nothing Then
            Return
        End If


        iReadedLength = workerRequest.GetPreloadedEntityBodyLength()

        Dim strUploadId As String = GetUploadId(bData, eContentEncode)

        ' Without an UploadFileInfo cached under the posted id, the request passes through to
        ' ASP.NET untouched.
        Dim ufiFileInfo As UploadFileInfo = HttpContext.Current.Cache(strUploadId)

        If ufiFileInfo Is Nothing Then
            Return
        End If

        Dim bytemaxsize As Long = ufiFileInfo.MaxSize
        ' Converts the megabyte limit to bytes: MaxSize 10 gives 10 * 1024 * 1000 = 10,240,000.
        ' The check is against the whole ContentLength, form fields included.
        bytemaxsize = bytemaxsize * 1024 * 1000
        If bytemaxsize > 0 And iLength > bytemaxsize Then
            Dim script As String = "<script type='text/javascript'>alert('The length of file more than " + ufiFileInfo.MaxSize.ToString() + " MB!');top.window.close();</script>"
            app.Context.Response.Write(script)
            app.Context.Response.[End]()
            Return
        End If

        ufiFileInfo.Status = UploadStatus.Initializing

        ufiFileInfo.iTotalBytes = iLength
        ' Body bytes still to be read from the client after the preloaded block.
        Dim iCountLeft As Integer = iLength - iReadedLength

        GetFile(bData, ufiFileInfo)
        If ufiFileInfo.Status = UploadStatus.[Error] Then
            Return
        ElseIf ufiFileInfo.Status = UploadStatus.CanceledByUser Then
            Return
        End If

        ufiFileInfo.Status = UploadStatus.Uploading
        Dim bFileData As Byte() = New Byte(BlockSize - 1) {}
        ' The speed clock starts only after the preloaded block has been parsed, and the byte
        ' count starts at the preloaded length.
        ufiFileInfo.dtStartFileRecv = DateTime.Now
        ufiFileInfo.iReadedBytes = iReadedLength

        If Not workerRequest.IsEntireEntityBodyIsPreloaded() Then
            Dim iReadLength As Integer
            ' ReadEntityBody can return fewer bytes than asked for, so each chunk is trimmed to
            ' iReadLength before parsing.
            While iCountLeft > BlockSize AndAlso workerRequest.IsClientConnected()
                iReadLength = workerRequest.ReadEntityBody(bFileData, BlockSize)
                Dim bChunk As Byte() = New Byte(iReadLength - 1) {}
                Array.Copy(bFileData, bChunk, iReadLength)
                GetFile(bChunk, ufiFileInfo)
                If ufiFileInfo.Status = UploadStatus.[Error] Then
                    Return
                ElseIf ufiFileInfo.Status = UploadStatus.CanceledByUser Then
                    Return
                End If
                ufiFileInfo.iReadedBytes += iReadLength
                iCountLeft -= iReadLength
            End While
            ' Reads the final partial block. Arriving here with nothing left, or with the client
            ' disconnected, marks the upload as Error.
            If iCountLeft > 0 AndAlso workerRequest.IsClientConnected() Then
                iReadLength = workerRequest.ReadEntityBody(bFileData, iCountLeft)
                Dim btemp As Byte() = New Byte(iReadLength - 1) {}
                For i As Integer = 0 To iReadLength - 1
                    btemp(i) = bFileData(i)
                Next
                GetFile(btemp, ufiFileInfo)
                If ufiFileInfo.Status = UploadStatus.[Error] Then
                    Return
                ElseIf ufiFileInfo.Status = UploadStatus.CanceledByUser Then
                    Return
                End If
                ufiFileInfo.iReadedBytes += iReadLength
            Else
                ufiFileInfo.Status = UploadStatus.[Error]
                Return
            End If
        End If

        ' brequest is Nothing only if no bytes were ever set aside as non-file data; in that case
        ' the request body is left as it was.
        If (Not brequest Is Nothing) Then
            Try
                InjectTextParts(app.Request, brequest)
                ufiFileInfo.Status = UploadStatus.Finish
            Catch
                ufiFileInfo.Status = UploadStatus.Error
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Parser for one chunk. In header mode it finds the next part's filename header and blank
    ''' line, records the name, and opens the temp file. In file mode it appends bytes until the
    ''' next boundary. After a boundary, the loop parses the remainder of the same chunk again.
    ''' </summary>
    Private Sub GetFile(ByVal bFileByte As Byte(), ByVal ufiFileInfo As UploadFileInfo)
        Dim bRun As Boolean = True
        While bRun
            If bFileByte.Length < 1 Then
                Return
            End If
            If bReadDataFinished Then
                If temp IsNot Nothing Then
                    ' UnionByte puts its second argument first, so the carried tail comes before
                    ' the new bytes.
                    bFileByte = UnionByte(bFileByte, temp)
                End If

                Dim istartindex As Integer = 0
                Dim iafterstartindex As Integer = 0
                Dim iafterendindex As Integer = 0
                Dim iendindex As Integer = 0

                ' The closing quote of name="..." followed by the filename attribute marks a file
                ' part, as opposed to a plain form field.
                Dim bdestTag As Byte() = eContentEncode.GetBytes("""; filename=")
                istartindex = DestTag(bFileByte, bdestTag, 0, bFileByte.Length)
                If istartindex < 0 Then
                    ' No file header: the last bendboundary.Length bytes are kept in case a header
                    ' straddles into the next chunk, and the rest go to brequest. A 100-byte
                    ' buffer with a 44-byte end boundary writes 56 bytes and carries 44.
                    temp = New Byte(Math.Min(bendboundary.Length, bFileByte.Length) - 1) {}
                    Array.Copy(bFileByte, bFileByte.Length - temp.Length, temp, 0, temp.Length)
                    WriteHttpRequestWithoutFileData(bFileByte, 0, bFileByte.Length - temp.Length, brequest)
                    Return
                End If
                istartindex += bdestTag.Length
                bdestTag = eContentEncode.GetBytes(vbCr & vbLf)

                iafterstartindex = DestTag(bFileByte, bdestTag, istartindex, bFileByte.Length)
                If iafterstartindex < 0 Then
                    ' Header incomplete: the buffer is carried from nine bytes before the name
                    ' value to the end, so the tag is searched again once the next chunk arrives.
                    temp = New Byte((bFileByte.Length - istartindex) + 8) {}
                    Array.Copy(bFileByte, bFileByte.Length - temp.Length, temp, 0, temp.Length)
                    WriteHttpRequestWithoutFileData(bFileByte, 0, bFileByte.Length - temp.Length, brequest)
                    Return
                End If
                iafterstartindex += bdestTag.Length
                ' These helpers search from the start of the buffer, so they read the first
                ' filename header present.
                ufiFileInfo.StrFullName = GetName(bFileByte, 0, bFileByte.Length - 1)
                ufiFileInfo.strExtensionName = GetExtensionName(bFileByte, 0, bFileByte.Length - 1)
                ufiFileInfo.StrFileName = GetFileName(bFileByte, 0, bFileByte.Length - 1)

                ' A blank line ends the part headers; file data starts right after it.
                bdestTag = eContentEncode.GetBytes(vbCr & vbLf & vbCr & vbLf)
                iafterendindex = DestTag(bFileByte, bdestTag, iafterstartindex, bFileByte.Length)
                If iafterendindex < 0 Then
                    temp = New Byte((bFileByte.Length - istartindex) + 8) {}
                    Array.Copy(bFileByte, bFileByte.Length - temp.Length, temp, 0, temp.Length)
                    WriteHttpRequestWithoutFileData(bFileByte, 0, bFileByte.Length - temp.Length, brequest)
                    Return
                End If
                iafterendindex += bdestTag.Length
                iFileIndex += 1
                ufiFileInfo.SetFileName(iFileIndex.ToString())

                ' The part headers, up to iafterendindex, are kept in brequest so that the form
                ' still lists the file field.
                WriteHttpRequestWithoutFileData(bFileByte, 0, iafterendindex + 1, brequest)
                ufiFileInfo.IFileStart = iafterendindex

                Dim tempDir As New DirectoryInfo(HttpContext.Current.Server.MapPath("TempUpload/" + ufiFileInfo.strFileGuid + "/"))
                If Not tempDir.Exists Then
                    Directory.CreateDirectory(HttpContext.Current.Server.MapPath("TempUpload/" + ufiFileInfo.strFileGuid + "/"))
                End If

                Dim tempFileInfo As New FileInfo(HttpContext.Current.Server.MapPath("TempUpload/" + ufiFileInfo.strFileGuid + "/" + iFileIndex.ToString()))

                Dim fileStream As FileStream
                ' An existing temp file is opened at position 0 and overwritten from the start,
                ' not appended.
                If Not tempFileInfo.Exists Then
                    fileStream = File.Create(HttpContext.Current.Server.MapPath("TempUpload/" + ufiFileInfo.strFileGuid + "/" + iFileIndex.ToString()))
                Else
                    fileStream = New FileStream(HttpContext.Current.Server.MapPath("TempUpload/" + ufiFileInfo.strFileGuid + "/" + iFileIndex.ToString()), FileMode.Open, FileAccess.Write)
                End If

                Dim iBoundaryIndex As Integer = 0
                Try
                iBoundaryIndex = DestTag(bFileByte, bboundary, ufiFileInfo.IFileStart, bFileByte.Length)
                ' No boundary yet: the last bboundary.Length bytes are held back because a
                ' boundary may straddle chunks. The rest is written, and the parser switches to
                ' file mode for the next chunk.
                If iBoundaryIndex < 0 Then
                    temp = New Byte(bboundary.Length - 1) {}
                    Array.Copy(bFileByte, bFileByte.Length - bboundary.Length, temp, 0, bboundary.Length)
                    fileStream.Write(bFileByte, ufiFileInfo.IFileStart, bFileByte.Length - bboundary.Length - ufiFileInfo.IFileStart)
                    bReadDataFinished = False
                    bRun = False
                Else
                    fileStream.Write(bFileByte, ufiFileInfo.IFileStart, iBoundaryIndex - ufiFileInfo.IFileStart)
                    ' If the end boundary follows and no further file header does, everything from
                    ' the boundary on is form data for brequest and parsing stops; otherwise the
                    ' loop continues with the remainder.
                    If DestTag(bFileByte, bendboundary, iBoundaryIndex, bFileByte.Length) > 0 And DestTag(bFileByte, eContentEncode.GetBytes("""; filename="), iBoundaryIndex, bFileByte.Length) = -1 Then
                        WriteHttpRequestWithoutFileData(bFileByte, iBoundaryIndex, bFileByte.Length - iBoundaryIndex, brequest)
                        bRun = False
                    Else
                        bRun = True
                    End If
                End If
                fileStream.Flush()
                Finally
                fileStream.Close()
                fileStream.Dispose()
                End Try
                ' The remainder from the boundary onward becomes the new buffer. temp is cleared
                ' so that it is not prepended a second time.
                If bRun Then
                    'bFileByte is the remainder of the buffer
                    temp = New Byte(bFileByte.Length - iBoundaryIndex - 1) {}
                    Array.Copy(bFileByte, iBoundaryIndex, temp, 0, bFileByte.Length - iBoundaryIndex)
                    bFileByte = UnionByte(temp, Nothing)
                    temp = Nothing
                End If
            Else
                Dim iBoundaryIndex As Integer = 0
                ' Prepends the bytes held back from the previous chunk so that a split boundary is
                ' rejoined.
                bFileByte = UnionByte(bFileByte, temp)
                Try
                    Using appendStream As New FileStream(HttpContext.Current.Server.MapPath("TempUpload/" + ufiFileInfo.strFileGuid + "/" + iFileIndex.ToString()), FileMode.Append, FileAccess.Write)

                    iBoundaryIndex = DestTag(bFileByte, bboundary, ufiFileInfo.ICurrentIndex, bFileByte.Length)
                    If iBoundaryIndex < 0 Then
                        temp = New Byte(bboundary.Length - 1) {}
                        Array.Copy(bFileByte, bFileByte.Length - bboundary.Length, temp, 0, bboundary.Length)
                        appendStream.Write(bFileByte, 0, bFileByte.Length - bboundary.Length)
                        bRun = False

                    Else
                        ' A boundary at offset 0 writes nothing and leaves bRun True, so the whole
                        ' buffer is parsed again in header mode, since bReadDataFinished becomes
                        ' True below.
                        If iBoundaryIndex > 0 Then
                            appendStream.Write(bFileByte, ufiFileInfo.ICurrentIndex, iBoundaryIndex - ufiFileInfo.ICurrentIndex)
                            If DestTag(bFileByte, bendboundary, iBoundaryIndex, bFileByte.Length) > 0 And DestTag(bFileByte, eContentEncode.GetBytes("""; filename="), iBoundaryIndex, bFileByte.Length) = -1 Then
                                WriteHttpRequestWithoutFileData(bFileByte, iBoundaryIndex, bFileByte.Length - iBoundaryIndex, brequest)
                                bRun = False
                            Else
                                bRun = True
                            End If
                        End If
                        bReadDataFinished = True
                    End If
                    appendStream.Flush()
                    appendStream.Close()
                    appendStream.Dispose()
                    End Using
                Catch ex As Exception
                    ufiFileInfo.Status = UploadStatus.Error
                    Throw ex
                End Try
                If bRun Then
                    temp = New Byte(bFileByte.Length - iBoundaryIndex - 1) {}
                    Array.Copy(bFileByte, iBoundaryIndex, temp, 0, bFileByte.Length - iBoundaryIndex)

                    bFileByte = UnionByte(temp, Nothing)
                    temp = Nothing

                End If

            End If
        End While
    End Sub

    ''' <summary>
    ''' Reads the value of the form field named UploadID: it finds the field header, skips the blank
    ''' line (+4 for CRLFCRLF), and takes the bytes up to the next CRLF. Any step that fails returns
    ''' String.Empty.
    ''' </summary>
    Private Function GetUploadId(ByVal array As Byte(), ByVal eEncode As Encoding) As String
        Dim strUploadIdHead As Byte() = eEncode.GetBytes("Content-Disposition: form-data; name=""UploadID""")
        Dim iStartIndex As Integer = DestTag(array, strUploadIdHead, 0, array.Length)
        If iStartIndex < 0 Then
            Return String.Empty
        End If

        iStartIndex = DestTag(array, eEncode.GetBytes(vbCr & vbLf & vbCr & vbLf), iStartIndex, array.Length)
        If iStartIndex < 0 Then
            Return String.Empty
        End If
        iStartIndex += 4

        Dim iEndIndex As Integer = DestTag(array, eEncode.GetBytes(vbCr & vbLf), iStartIndex, array.Length)
        If iEndIndex < 0 Then
            Return String.Empty
        End If

        Return eEncode.GetString(array, iStartIndex, iEndIndex - iStartIndex)
    End Function

    ''' <summary>
    ''' Appends a slice of bWriteByte to the ByRef buffer, creating it on first use, so brequest
    ''' keeps the non-file bytes in arrival order.
    ''' </summary>
    Private Sub WriteHttpRequestWithoutFileData(ByVal bWriteByte As Byte(), ByVal iStartIndex As Integer, ByVal iLength As Integer, ByRef bHttpRequestByte As Byte())
        If bHttpRequestByte Is Nothing Then
            bHttpRequestByte = New Byte(iLength - 1) {}
            Array.Copy(bWriteByte, iStartIndex, bHttpRequestByte, 0, iLength)
        Else
            Dim bRequest As Byte() = New Byte(iLength - 1) {}
            Array.Copy(bWriteByte, iStartIndex, bRequest, 0, iLength)
            bHttpRequestByte = UnionByte(bRequest, bHttpRequestByte)
        End If
    End Sub

    ''' <summary>
    ''' Uses reflection on System.Web internals to replace the request's raw body with an
    ''' HttpRawUploadedContent that holds only textParts, and sets the content length to match. A
    ''' missing _rawContent or _contentLength returns quietly. A missing field on the content object
    ''' throws, which BeginRequest turns into Error.
    ''' </summary>
    Private Sub InjectTextParts(ByVal request As HttpRequest, ByVal textParts As Byte())

        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        Dim requestType As Type = request.[GetType]()
        Dim _rawContent As FieldInfo = requestType.GetField("_rawContent", flags)
        Dim _contentLength As FieldInfo = requestType.GetField("_contentLength", flags)

        If _rawContent Is Nothing OrElse _contentLength Is Nothing Then
            ' unexpected
            Return
        End If

        Dim webAssembly As [Assembly] = [Assembly].GetAssembly(GetType(HttpRequest))
        Dim uploadedContent As Object = [Activator].CreateInstance(webAssembly.[GetType]("System.Web.HttpRawUploadedContent"), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, New Object() {textParts.Length + 1024, textParts.Length}, System.Globalization.CultureInfo.CurrentCulture, Nothing)
        Dim _uploadedType As Type = uploadedContent.[GetType]()

        Dim _completed As FieldInfo = _uploadedType.GetField("_completed", flags)
        _completed.SetValue(uploadedContent, True)

        Dim _data As FieldInfo = _uploadedType.GetField("_data", flags)
        _data.SetValue(uploadedContent, textParts)

        Dim _length As FieldInfo = _uploadedType.GetField("_length", flags)
        _length.SetValue(uploadedContent, textParts.Length)

        Dim _fileThreshold As FieldInfo = _uploadedType.GetField("_fileThreshold", flags)
        _fileThreshold.SetValue(uploadedContent, textParts.Length + 1024)

        _rawContent.SetValue(request, uploadedContent)
        _contentLength.SetValue(request, textParts.Length)
    End Sub

    ''' <summary>
    ''' Text after the last dot of the client name, or the whole name if there is no dot:
    ''' "C:\a\b.txt" gives "txt". "C:\v1.2\file" gives "2\file", which contains a path separator and
    ''' so returns empty.
    ''' </summary>
    Private Function GetExtensionName(ByVal array As Byte(), ByVal istartindex As Integer, ByVal iendindex As Integer) As String
        Dim fullName As String = GetName(array, istartindex, iendindex)
        Dim extension As String = fullName.Substring(fullName.LastIndexOf(".") + 1)
        If extension.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then
            Return String.Empty
        End If
        Return extension
    End Function

    ''' <summary>
    ''' Strips any Windows or Unix path the client sent: "C:\a\b.txt" gives "b.txt".
    ''' </summary>
    Private Function GetFileName(ByVal array As Byte(), ByVal istartindex As Integer, ByVal iendindex As Integer) As String
        Dim fullName As String = GetName(array, istartindex, iendindex)
        Return fullName.Substring(fullName.LastIndexOfAny(New Char() {"\"c, "/"c}) + 1)
    End Function

    ''' <summary>
    ''' Takes the quoted filename value. The start index points at the opening quote, and the end
    ''' index is the CRLF position minus 2, the last name character. For filename="a.txt" followed
    ''' by CRLF, this reads the 5 bytes "a.txt" and drops both quotes.
    ''' </summary>
    Private Function GetName(ByVal array As Byte(), ByVal istartindex As Integer, ByVal iendindex As Integer) As String
        Dim bdestTag As Byte() = eContentEncode.GetBytes("""; filename=")
        Dim iAfterStartIndex As Integer = DestTag(array, bdestTag, istartindex, iendindex) + bdestTag.Length

        If iAfterStartIndex < 0 Then
            Return String.Empty
        End If

        bdestTag = eContentEncode.GetBytes(vbCr & vbLf)
        Dim iAfterEndIndex As Integer = DestTag(array, bdestTag, iAfterStartIndex, iendindex) - 2

        Dim sTempName As String
        If iAfterEndIndex > iAfterStartIndex Then
            sTempName = eContentEncode.GetString(array, iAfterStartIndex + 1, iAfterEndIndex - iAfterStartIndex)
        Else
            Return String.Empty
        End If
        Return sTempName
    End Function

    ''' <summary>
    ''' Everything after "boundary=" becomes the token, prefixed with CRLF and "--": "boundary=XYZ"
    ''' gives the bytes CR LF - - X Y Z.
    ''' </summary>
    Private Function GetMultipartBoundary(ByVal ContentType As String) As [Byte]()
        Dim iStartIndex As Integer = ContentType.IndexOf("boundary=")
        Dim sBoundary As String = ContentType.Substring(iStartIndex + 9)
        sBoundary = "--" + sBoundary
        Return System.Text.Encoding.ASCII.GetBytes((vbCr & vbLf & sBoundary).ToCharArray())
    End Function

    ''' <summary>
    ''' Same as the boundary above with "--" appended, the marker that closes the whole body:
    ''' "\r\n--XYZ--".
    ''' </summary>
    Private Function GetEndBoundary(ByVal ContentType As String) As [Byte]()
        Dim iStartIndex As Integer = ContentType.IndexOf("boundary=")
        Dim sBoundary As String = ContentType.Substring(iStartIndex + 9)
        sBoundary = "--" + sBoundary + "--"
        Return System.Text.Encoding.ASCII.GetBytes((vbCr & vbLf & sBoundary).ToCharArray())
    End Function

    ''' <summary>
    ''' Returns a new array with boldbyte first and bnewbyte after it: old [1,2] and new [3] give
    ''' [1,2,3]. A Nothing bnewbyte returns boldbyte itself, which may be Nothing; UnionByte(temp,
    ''' Nothing) yields a copy of temp.
    ''' </summary>
    Private Function UnionByte(ByVal bnewbyte As Byte(), ByVal boldbyte As Byte()) As Byte()
        Dim iLength As Integer = 0
        If bnewbyte IsNot Nothing Then
            If boldbyte IsNot Nothing Then
                iLength = boldbyte.Length
            End If
            Dim bresultByte As Byte() = New Byte(bnewbyte.Length + (iLength - 1)) {}
            If boldbyte IsNot Nothing Then
                boldbyte.CopyTo(bresultByte, 0)
            End If
            bnewbyte.CopyTo(bresultByte, iLength)
            Return bresultByte
        End If
        Return boldbyte
    End Function

    Private Function GetWorkerRequest(ByVal context As HttpContext) As HttpWorkerRequest
        ' The context argument is not used; the worker request comes from HttpContext.Current
        ' acting as IServiceProvider.
        Dim provider As IServiceProvider = CType(HttpContext.Current, IServiceProvider)
        Return DirectCast(provider.GetService(GetType(HttpWorkerRequest)), HttpWorkerRequest)
    End Function


    Private Shared Function StringStartsWithAnotherIgnoreCase(ByVal s1 As String, ByVal s2 As String) As Boolean
        ' Compares only the first s2.Length characters, case-insensitively and
        ' culture-invariantly.
        Return String.Compare(s1, 0, s2, 0, s2.Length, True, System.Globalization.CultureInfo.InvariantCulture) = 0
    End Function

    Private Function IsUploadRequest(ByVal request As HttpRequest) As Boolean
        Return StringStartsWithAnotherIgnoreCase(request.ContentType, "multipart/form-data")
    End Function

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub

    ''' <summary>
    ''' Returns the first index where tag occurs, starting at startIndex, with the whole tag ending
    ''' before maxLength, or -1. Array.IndexOf jumps to the next candidate first byte, and each byte
    ''' of the tag is then checked. Example: buffer "aab" and tag "ab" reject index 0 at the second
    ''' byte, advance to 1, and return 1.
    ''' </summary>
    Public Function DestTag(ByVal buffer As Byte(), ByVal tag As Byte(), ByVal startIndex As Integer, ByVal maxLength As Integer) As Integer
        Dim bmatch As Boolean = True

        Dim EndIndex As Integer = maxLength - tag.Length + 1
        While startIndex < EndIndex
            bmatch = True

            Dim i As Integer = Array.IndexOf(buffer, tag(0), startIndex, EndIndex - startIndex)
            If i < 0 Then
                Return -1
            End If
            For j As Integer = 0 To tag.Length - 1
                If buffer(i + j) <> tag(j) Then
                    ' Moving to the candidate first and then one past it on its own recheck
                    ' ensures that the loop always advances.
                    If i > startIndex Then
                        startIndex = i
                    Else
                        startIndex += 1
                    End If
                    bmatch = False
                    Exit For
                End If
            Next
            If bmatch Then
                Return i
            End If
        End While

        Return -1
    End Function

End Class
