' Holds one active substance with its English name and CAS number, copied from a WirkstoffItem,
' plus an API name and a result count set after construction; each instance becomes one
' spreadsheet row.
Imports Atlas.Extensions

Public NotInheritable Class WirkstoffCasMatch

	Public Property Wirkstoff As String = String.Empty

	Public Property WirkstoffEN As String = String.Empty

	Public Property CASNumber As String = String.Empty

	Public Property NameApi As String = String.Empty
	Public Property Results As Integer = 0

	Public ReadOnly Property NameApiFirstPart As String
		Get
			If NameApi.IsEmptyOrNothing Then Return String.Empty

			' Empty pieces are dropped, so ",b" gives "b" and "a,b" gives "a"; a string of only
			' commas yields the empty string.
			Dim SplitApi As String() = NameApi.Split(",".ToCharArray, StringSplitOptions.RemoveEmptyEntries)

			If SplitApi.Any Then Return SplitApi.FirstOrDefault
			Return String.Empty
		End Get
	End Property

	Sub New(value As WirkstoffItem)
		Me.Wirkstoff = value.Wirkstoff
		Me.WirkstoffEN = value.WirkstoffEN
		Me.CASNumber = value.CASNumber
	End Sub

End Class
