' Wraps one VerbrauchValue as a filter option with a label and a selectability flag. It labels no
' member specially and enables no filter control for any member, so a selected item drives no text
' box, combo box or check box.
Namespace Filters

Public NotInheritable Class VerbrauchItem

    ''' <summary>
    ''' Stores the enum's number; Value casts it back.
    ''' </summary>
    Public ReadOnly Property ID As Integer

    Protected Friend Sub New(ByVal value As VerbrauchValue)
        _ID = value
    End Sub

    Public ReadOnly Property Value As VerbrauchValue
        Get
            Return CType(Me.ID, VerbrauchValue)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            ' With only Case Else, every label is the enum member name, e.g. "None" for None.
            Select Case Me.Value

                Case Else
                    Return Me.Value.ToString
            End Select
        End Get
    End Property

    Public ReadOnly Property IsSelectable As Boolean
        Get
            Select Case Me.Value
                ' None is the only member that cannot be selected.
                Case VerbrauchValue.None
                    Return False

                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesTextBoxFilter As Boolean
        Get
            ' No cases precede Case Else, so all three Enables properties return False.
            Select Case Me.Value

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesComboBoxFilter As Boolean
        Get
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
