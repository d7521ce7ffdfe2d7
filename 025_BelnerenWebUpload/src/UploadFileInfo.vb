Imports System.IO
Imports System.Web

''' <summary>
''' Status values the upload module assigns while it parses a multipart request: Initializing once
''' the cached entry is found, Uploading while chunks are read, Finish after the text parts are
''' injected or SaveAs moves the files, and Error on a failed read, a failed write or a missing temp
''' folder; the module stops reading as soon as it sees Error or CanceledByUser.
''' </summary>
Public Enum UploadStatus
	[Error]
	Initializing
	Uploading
	Finish
	CanceledByUser
End Enum

Public Class UploadFileInfo
	''' <summary>
	''' Bytes of the request body consumed so far; fSpeed and iPercent are both computed from it.
	''' </summary>
	Public iReadedBytes As Integer = 0

	Public iTotalBytes As Integer = 0

	Public iTotalSeconds As Double = 0

	Public dtStartFileRecv As DateTime

	Private m_strFullName As String

	Private m_strFileName As String

	''' <summary>
	''' Maps a part index ("1", "2", ...) to the client file name; SaveAs uses it to rename the temp
	''' files, which are named by that index.
	''' </summary>
	Private strFileNames As New Hashtable()

	''' <summary>
	''' Offset in the current parse buffer where the file bytes of the part being read begin.
	''' </summary>
	Private m_iFileStart As Integer

	Public strExtensionName As String

	Private m_iCurrentIndex As Integer

	''' <summary>
	''' Limit in megabytes, which the module multiplies by 1024 * 1000; 0 means no limit.
	''' </summary>
	Private _MaxSize As Long = 0

	Private str_FileGuid As String = String.Empty

	Public bHasErrorInfo As Boolean = False

	Public Status As UploadStatus = UploadStatus.Initializing

	Private str_TempDir As String

	Public Property StrFullName() As String
		Get
			Return m_strFullName
		End Get
		Set
			m_strFullName = value
		End Set
	End Property

	Public Property StrFileName() As String
		Get
			Return m_strFileName
		End Get
		Set
			m_strFileName = value
		End Set
	End Property

	Public Function GetFileName(index As String) As String
		Return DirectCast(strFileNames(index), String)
	End Function

	Public Sub SetFileName(index As String, filename As String)
		' Hashtable.Add throws ArgumentException if the index was already recorded.
		strFileNames.Add(index, filename)
	End Sub

	Public Sub SetFileName(index As String)
		' VB string comparison treats Nothing as equal to String.Empty, so a name that was never
		' set is skipped as well.
		If m_strFileName <> String.Empty Then
			strFileNames.Add(index, m_strFileName)
		End If
	End Sub

	Public Property IFileStart() As Integer
		Get
			Return m_iFileStart
		End Get
		Set
			m_iFileStart = value
		End Set
	End Property

	Public Property ICurrentIndex() As Integer
		Get
			Return m_iCurrentIndex
		End Get
		Set
			m_iCurrentIndex = value
		End Set
	End Property

	''' <summary>
	''' Average kilobytes per second since dtStartFileRecv, rounded to one decimal by formatting and
	''' re-parsing: 512000 bytes after 10 s gives 500 KB / 10 = 50.0. Reading it also stores the
	''' elapsed seconds in iTotalSeconds.
	''' </summary>
	Public ReadOnly Property fSpeed() As Double
		Get
			If Me.iReadedBytes <= 0 Then
				Return 0
			End If

			Dim ts As TimeSpan = DateTime.Now - Me.dtStartFileRecv
			If ts.TotalSeconds > 0 Then
				Me.iTotalSeconds = ts.TotalSeconds

				Return Double.Parse(((Me.iReadedBytes / 1024.0R) / ts.TotalSeconds).ToString("0.0"))
			End If

			Return 0
		End Get
	End Property

	Public ReadOnly Property iPercent() As Integer
		Get
			If Me.iTotalBytes > 0 Then
				' Floors rather than rounds: 999 of 1000 bytes gives 99.9, reported as 99.
				Return Convert.ToInt32(Math.Floor((CDbl(Me.iReadedBytes) / CDbl(Me.iTotalBytes)) * 100))
			Else
				Return 0
			End If
		End Get
	End Property

	Public Property MaxSize() As Long
		Get
			Return _MaxSize
		End Get
		Set
			_MaxSize = value
		End Set
	End Property

	Public Property strFileGuid() As String
		Get
			Return str_FileGuid
		End Get
		Set
			str_FileGuid = value
		End Set
	End Property

	Public Property strTempDir() As String
		Get
			Return str_TempDir
		End Get
		Set
			str_TempDir = value
		End Set
	End Property

	Public Sub New()
	End Sub

	Public Sub New(sFileName As String)
		Me.m_strFileName = sFileName
	End Sub

	''' <summary>
	''' Moves every file in strTempDir into strSavePath and then deletes the temp folder. Each
	''' target name is resultFileName if given; otherwise the temp file's name without extension is
	''' looked up in the index map, so temp file "2" becomes whatever name was recorded under "2".
	''' </summary>
	Public Overloads Sub SaveAs(strSavePath As String, Optional resultFileName As String = "")
		Dim strTempFileName As String
		Dim strRealFileName As String

		' The target paths below are built by plain concatenation, so the folder must end with a
		' separator.
		If strSavePath.EndsWith("\") = False Then
			strSavePath = strSavePath + "\"
		End If

		Dim tempDir As New DirectoryInfo(strTempDir)
		If tempDir.Exists Then

			Directory.CreateDirectory(strSavePath)
			For Each tempFile As FileInfo In tempDir.GetFiles()
				If resultFileName <> "" Then
					strRealFileName = resultFileName
                   Else
                       strTempFileName = System.IO.Path.GetFileNameWithoutExtension(tempFile.Name)
                       strRealFileName = Me.GetFileName(strTempFileName)
				End If
				' FileInfo.MoveTo fails if the destination exists, so any earlier file with that
				' name is removed first; File.Delete does nothing when there is none.
				File.Delete(strSavePath + strRealFileName)
				tempFile.MoveTo(strSavePath + strRealFileName)
			Next
			tempDir.Delete(True)
			Me.Status = UploadStatus.Finish
		Else
			Me.Status = UploadStatus.Error
		End If
	End Sub

End Class
