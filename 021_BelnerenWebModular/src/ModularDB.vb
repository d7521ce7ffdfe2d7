' Defines the abstract data-access contract each database backend implements: insert, update,
' query and delete. One set of overloads takes a web Table plus an id string, and the other takes
' an iPanel plus a data schema string. Subclasses also inherit SetReadOnly, which locks every
' control collected in a hashtable and then empties the hashtable so it can be refilled.
Imports Belneren.Web.UI.WebControls
Imports System.Collections.Specialized

Public MustInherit Class ModularDB

    ''' <summary>
    ''' Every entry's Value must be an iWebControl, or the assignment inside the loop fails at
    ''' runtime. Clearing happens only after the enumeration finishes, because changing a hashtable
    ''' while enumerating it invalidates the enumerator.
    ''' </summary>
    Protected Sub SetReadOnly(ByRef keyHash As Hashtable)
        'Set Readonly=True and clear the hashtable
        Dim myEnum As IDictionaryEnumerator = keyHash.GetEnumerator
        While (myEnum.MoveNext())
            Dim wc As iWebControl = myEnum.Entry.Value
            wc.ReadOnly = True
        End While
        keyHash.Clear()

    End Sub

    MustOverride Function db_Insert(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String) As String
    MustOverride Sub db_Update(ByVal FieldValues As System.Web.UI.WebControls.Table, ByVal _GID As String)
    MustOverride Sub db_Delete(ByVal FieldValues As NameValueCollection, ByVal _GID As String)

    MustOverride Function db_Insert(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, _
                                     ByVal _DataSchema As String) As NameValueCollection
    ''' <summary>
    ''' db_Query is the only member that returns an array of collections rather than a single one.
    ''' </summary>
    MustOverride Function db_Query(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, _
                                   ByVal _DataSchema As String, _
                                   ByVal _KeyValues As NameValueCollection) As NameValueCollection()
    MustOverride Function db_Update(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, _
                                   ByVal _DataSchema As String) As NameValueCollection
    MustOverride Sub db_Delete(ByVal FieldValues As Belneren.Web.UI.WebControls.iPanel, _
                                   ByVal _DataSchema As String)
End Class
