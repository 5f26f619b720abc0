' Wraps one HistorieKategorieValue as a filter option, giving its label, whether it can be chosen
' and which input control it enables. Kategorie and Beschreibung both use the text box; no member
' enables the combo box or check box.
Namespace Filters

Public NotInheritable Class HistorieKategorieItem

    ''' <summary>
    ''' Stores the enum's number, which Value casts back.
    ''' </summary>
    Public ReadOnly Property ID As Integer

    Protected Friend Sub New(ByVal value As HistorieKategorieValue)
        _ID = value
    End Sub

    Public ReadOnly Property Value As HistorieKategorieValue
        Get
            Return CType(Me.ID, HistorieKategorieValue)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            ' This Select has no Case Else, so a member without a case falls through to the Return
            ' below.
            Select Case Me.Value
                Case HistorieKategorieValue.Kategorie
                    Return "Kategorie"
                Case HistorieKategorieValue.Beschreibung
                    Return "Beschreibung"
            End Select

            ' Reached for None and any other unnamed member, returning the enum member name.
            Return Me.Value.ToString
        End Get
    End Property

    Public ReadOnly Property IsSelectable As Boolean
        Get
            Select Case Me.Value
                Case HistorieKategorieValue.None
                    Return False

                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesTextBoxFilter As Boolean
        Get
            Select Case Me.Value
                Case HistorieKategorieValue.Kategorie,
                     HistorieKategorieValue.Beschreibung
                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesComboBoxFilter As Boolean
        Get
            ' Only Case Else is present, so the combo box and check box filters are off for every
            ' member.
            Select Case Me.Value

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesCheckBoxFilter As Boolean
        Get
            Select Case Me.Value

                Case Else
                    Return False
            End Select
        End Get
    End Property

End Class
End Namespace
