Namespace Filters

''' <summary>
''' Filter option for the fertiliser list, wrapping one DuengerValue. Each member enables at most
''' one of the text box, combo box and check box filters, and None enables none of them.
''' </summary>
Public NotInheritable Class DuengerItem

    ''' <summary>
    ''' Stores the enum member as its integer, and Value casts it back.
    ''' </summary>
    Public ReadOnly Property ID As Integer

    ''' <summary>
    ''' Protected Friend on a NotInheritable class means only code in this assembly can create
    ''' items.
    ''' </summary>
    Protected Friend Sub New(ByVal value As DuengerValue)
        _ID = value
    End Sub

    Public ReadOnly Property Value As DuengerValue
        Get
            Return CType(Me.ID, DuengerValue)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Select Case Me.Value
                Case DuengerValue.Verwendbar_Ja
                    Return "Verwendbar"
                Case DuengerValue.Verwendbar_Nein
                    Return "Nicht verwendbar"
                Case DuengerValue.Typ
                    Return "Typ"
                Case DuengerValue.Bezeichnung
                    Return "Bezeichnung"
                ' Members without a case here show their enum member name, e.g. "None".
                Case Else
                    Return Me.Value.ToString
            End Select
        End Get
    End Property

    Public ReadOnly Property IsSelectable As Boolean
        Get
            Select Case Me.Value
                ' None is the only member excluded from selection.
                Case DuengerValue.None
                    Return False

                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesTextBoxFilter As Boolean
        Get
            Select Case Me.Value
                Case DuengerValue.Bezeichnung
                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesComboBoxFilter As Boolean
        Get
            Select Case Me.Value
                Case DuengerValue.Typ
                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesCheckBoxFilter As Boolean
        Get
            Select Case Me.Value
                Case DuengerValue.Verwendbar_Ja,
                     DuengerValue.Verwendbar_Nein

                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

End Class
End Namespace
