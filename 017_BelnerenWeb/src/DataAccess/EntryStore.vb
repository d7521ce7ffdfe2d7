' Bundles a DataSet, a Boolean flag and a store id string as public fields.
Namespace DataAccess
Public Class EntryStore


    Public DataSet As DataSet = Nothing
    Public AllowCustom As Boolean = False
    Public Storeid As String = ""

End Class
End Namespace
