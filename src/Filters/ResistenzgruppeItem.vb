' Wraps one ResistenzgruppeValue as a filter option, giving its label, whether it can be chosen
' and which input control it enables. All six labelled members, Code, Komitee, Wirkungsweise,
' Bemerkung, Gruppenname and Zusatz, use the text box, so every labelled member is a text filter;
' no member enables the combo box or check box.
Namespace Filters

Public NotInheritable Class ResistenzgruppeItem

    ''' <summary>
    ''' Stores the enum's number; Value casts it back.
    ''' </summary>
    Public ReadOnly Property ID As Integer

    Protected Friend Sub New(ByVal value As ResistenzgruppeValue)
        _ID = value
    End Sub

    Public ReadOnly Property Value As ResistenzgruppeValue
        Get
            Return CType(Me.ID, ResistenzgruppeValue)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            ' Each label here matches its member name, so the cases only pin the text if a member
            ' is renamed.
            Select Case Me.Value
                Case ResistenzgruppeValue.Code
                    Return "Code"
                Case ResistenzgruppeValue.Komitee
                    Return "Komitee"
                Case ResistenzgruppeValue.Wirkungsweise
                    Return "Wirkungsweise"
                Case ResistenzgruppeValue.Bemerkung
                    Return "Bemerkung"
                Case ResistenzgruppeValue.Gruppenname
                    Return "Gruppenname"
                Case ResistenzgruppeValue.Zusatz
                    Return "Zusatz"
                ' Unlabelled members, None included, show their enum member name.
                Case Else
                    Return Me.Value.ToString
            End Select
        End Get
    End Property

    Public ReadOnly Property IsSelectable As Boolean
        Get
            Select Case Me.Value
                ' None is the only member excluded from selection.
                Case ResistenzgruppeValue.None
                    Return False

                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesTextBoxFilter As Boolean
        Get
            Select Case Me.Value
                ' Listed in a different order than in Name; order does not matter in a Case list.
                Case ResistenzgruppeValue.Bemerkung,
                     ResistenzgruppeValue.Code,
                     ResistenzgruppeValue.Gruppenname,
                     ResistenzgruppeValue.Komitee,
                     ResistenzgruppeValue.Wirkungsweise,
                     ResistenzgruppeValue.Zusatz
                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesComboBoxFilter As Boolean
        Get
            ' Only Case Else is present, so every member returns False.
            Select Case Me.Value

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesCheckBoxFilter As Boolean
        Get
            Select Case Me.Value
                ' No specific case exists, so the check box filter is off for every member.
                Case Else
                    Return False
            End Select
        End Get
    End Property

End Class
End Namespace
