' Wraps one HistorieValue as a filter option, giving its label, whether it can be chosen and which
' input control it enables. Sichtbar_Ja and Sichtbar_Nein drive the check box and Kategorie the
' combo box; no member enables the text box.
Namespace Filters

Public NotInheritable Class HistorieItem

    ''' <summary>
    ''' Holds the enum's number; Value casts it back to HistorieValue.
    ''' </summary>
    Public ReadOnly Property ID As Integer

    Protected Friend Sub New(ByVal value As HistorieValue)
        _ID = value
    End Sub

    Public ReadOnly Property Value As HistorieValue
        Get
            Return CType(Me.ID, HistorieValue)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Select Case Me.Value
                Case HistorieValue.Sichtbar_Ja
                    Return "Sichtbar"
                Case HistorieValue.Sichtbar_Nein
                    Return "Nicht sichtbar"
                Case HistorieValue.Kategorie
                    Return "Kategorie"
                ' None and any other unnamed member fall back to the enum member name.
                Case Else
                    Return Me.Value.ToString
            End Select
        End Get
    End Property

    Public ReadOnly Property IsSelectable As Boolean
        Get
            Select Case Me.Value
                ' None is the only member that cannot be selected.
                Case HistorieValue.None
                    Return False

                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesTextBoxFilter As Boolean
        Get
            ' No case precedes Case Else, so every member returns False.
            Select Case Me.Value

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesComboBoxFilter As Boolean
        Get
            Select Case Me.Value
                ' Kategorie is the only member given a combo box.
                Case HistorieValue.Kategorie
                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesCheckBoxFilter As Boolean
        Get
            Select Case Me.Value
                ' Both Sichtbar members share the check box, told apart only by value and label.
                Case HistorieValue.Sichtbar_Ja,
                     HistorieValue.Sichtbar_Nein
                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

End Class
End Namespace
