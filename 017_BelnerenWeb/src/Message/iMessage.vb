' Fetches a message template by number and fills its ## placeholders from a comma-separated list.
Namespace Message
	Public Class iMessage
		''' <summary>
		''' 取出MSG TB中的錯誤訊息
		''' </summary>
		''' <param name="msgNO"></param>
		''' <param name="otherMsg">針對msgcontent做新的資料替換,多筆以","分離</param>
		''' <returns></returns>
		''' <remarks></remarks>
		Public Shared Function GetMessage(ByVal msgNO As String, Optional ByVal otherMsg As String = "") As String
			Dim msgcontent As String
			Dim srtpos As Integer = 0
			Dim i As Integer = 0
			Dim adata() As String
			Dim errpos As Integer

			Try
				Dim ldr As DataRow
				ldr = Data.iXdb.SelectSingleRecord("message", msgNO)

				If Not ldr Is Nothing Then
					msgcontent = CStr(ldr("msgcontent"))
					If otherMsg <> "" Then
						adata = Split(otherMsg, ",")
						errpos = msgcontent.IndexOf("##", srtpos)
						' Markers are filled left to right with pieces in order: Field ## exceeds
						' ## with Name,10 becomes Field Name exceeds 10. More markers than pieces
						' overruns adata, and the Catch then returns an empty string; extra pieces
						' are ignored.
						While errpos > -1
							msgcontent = msgcontent.Remove(errpos, 2)
							msgcontent = msgcontent.Insert(errpos, adata(i))
							srtpos = errpos
							errpos = msgcontent.IndexOf("##", srtpos)
							i += 1
						End While
					End If
					Return msgcontent
				Else
					Return ""
				End If

			Catch ex As Exception
				' Any failure, including a failed lookup, yields an empty string, the same as a
				' missing record.
				Return ""
			End Try
		End Function
	End Class
End Namespace
