''' <summary>
''' Keyed string settings that keep no state of their own: the shared Items property and the default
''' indexer both pass every read and write to LoginUser.Items.
''' </summary>
Public Class UserProfile

#Region " Personaliseroptionen "

	Public Shared Property Items(ByVal Key As String) As String
		Get
			Return Belneren.Web.Business.LoginUser.Items(Key)
		End Get
		Set(ByVal value As String)
			Belneren.Web.Business.LoginUser.Items(Key) = value
		End Set
	End Property

	Default Public Property mItems(ByVal Key As String) As String
		Get
			Return Items(Key)
		End Get
		Set(ByVal value As String)
			Items(Key) = value
		End Set
	End Property

#End Region

End Class
