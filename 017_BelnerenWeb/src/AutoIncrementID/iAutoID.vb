' Builds the next identifier for a key: the key's apautoid row supplies a counter, which is
' incremented, zero-padded to the stored width and prefixed with the key. The counter is saved
' back only when updMaxId is True, so repeated calls without it return the same identifier.
Imports System
Imports System.Data
Imports Belneren.Web.Data

Namespace AutoIncrementID

    Public Class iAutoID

        Public Function GetAutoID(ByVal hid As String, Optional ByVal updMaxId As Boolean = False) As String
            Dim maxID As Integer
            Dim result As String
            Dim idLength As Integer
            Dim tableName As String


            Dim Db As iMdb = DbSelector.GetDbClass
            Dim aRecord As DataRow = iXdb.SelectSingleRecord("apautoid", hid)
            If aRecord Is Nothing Then
                Throw New Exception("The " & hid & " can't be found in  apAutoId DataTable")

            Else
                maxID = aRecord("maxid") + 1
                idLength = aRecord("idlength")
                tableName = aRecord("name")

                Dim i As Integer
                For i = 1 To idLength
                    result = result & "0"
                Next
                ' Example: hid INV, maxid 41 and idlength 5 give INV00042. Right keeps only the
                ' last idlength characters, so 123 at width 2 yields 23.
                result = hid & Right(result & maxID.ToString(), idLength)

                If updMaxId Then
                    iXdb.UpdateRecord("apautoid", New Object() {hid, tableName, maxID, idLength})

                End If

            End If

            Return result

        End Function


    End Class
End Namespace
