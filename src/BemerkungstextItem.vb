''' <summary>
''' Wraps one BemerkungstextValue, stored only as its integer ID, and maps it to a German display
''' label.
''' </summary>
Public NotInheritable Class BemerkungstextItem

    Public ReadOnly Property ID As Integer = 0I

    Public ReadOnly Property Text As String
        Get
            ' Value is derived from ID, so the label always follows the stored integer.
            Select Case Value
                Case BemerkungstextValue.Leer
                    Return String.Empty
                Case BemerkungstextValue.Einzelantrag
                    Return "Einzelantrag"
                Case BemerkungstextValue.FlaecheGroesser125
                    Return "Raumkultur > 125 cm"
                Case BemerkungstextValue.FlaecheGroesser50
                    Return "Raumkultur > 50 cm"
                Case BemerkungstextValue.FlaecheKleiner125
                    Return "Flächenkultur < 125 cm"
                Case BemerkungstextValue.FlaecheKleiner50
                    Return "Flächenkultur < 50 cm"
                Case Else
                    ' A member without its own case falls back to its enum name plus its ID; a
                    ' member named X with ID 7 would show "X (7)".
                    Return Value.ToString() & " (" & ID & ")"
            End Select
        End Get
    End Property

    Public ReadOnly Property Value As BemerkungstextValue
        Get
            ' Value is recomputed from ID on every read, so ID is the only stored state.
            Return CType(ID, BemerkungstextValue)
        End Get
    End Property

    ''' <summary>
    ''' Only code in this assembly can construct items, because the class cannot be inherited.
    ''' </summary>
    Protected Friend Sub New(value As BemerkungstextValue)
        ID = CInt(value)
    End Sub

End Class
