Imports Atlas.Extensions

Public MustInherit Class Kode

	''' <summary>
	''' Field, welches mit wenigstens den für diese Klasse wichtigen dingen gefüllt ist. 
	''' </summary>
	Protected Friend Property FieldKodeID As String

	''' <summary>
	''' Die *Kode* ID 
	''' 20 Stellen
	''' </summary>
	Public Property KodeID As String
		Get
			' Only reading applies the 20-place length. The setter keeps the raw value.
			Return FieldKodeID.SetLength(20).Trim
		End Get
		Set(value As String)
			Me.FieldKodeID = value
		End Set
	End Property

	''' <summary>
	''' Erstelle ein neues Objekt und initialisiere wenigstens das Field
	''' </summary>
	Sub New()
		' Starts empty so the getter has a string to work on.
		Me.FieldKodeID = String.Empty
	End Sub

End Class
