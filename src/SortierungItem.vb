''' <summary>
''' Wraps one SortierungValue as its integer ID and supplies the label shown for it.
''' </summary>
Public NotInheritable Class SortierungItem

    Public ReadOnly Property ID As Integer = 0I

    Public ReadOnly Property Text As String
        Get
            Select Case Value
                Case SortierungValue.BezeichnungTyp
                    Return "Bezeichnung > Typ"
                Case SortierungValue.TypBezeichnung
                    Return "Typ > Bezeichnung"
                Case Else
                    ' Every member without its own case displays its plain enum name.
                    Return Value.ToString()
            End Select
        End Get
    End Property

    Public ReadOnly Property Value As SortierungValue
        Get
            ' Value is converted from the stored ID on each read, so ID is the only state the item
            ' keeps.
            Return CType(ID, SortierungValue)
        End Get
    End Property

    Protected Friend Sub New(value As SortierungValue)
        ID = CInt(value)
    End Sub

End Class
