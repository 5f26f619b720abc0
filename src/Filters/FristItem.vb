' Wraps one FristValue as a filter option, giving its display name, whether it can be chosen, and
' which input control it enables. Only the text box filter is ever enabled; the combo box and
' check box properties return False for every member.
Namespace Filters

Public NotInheritable Class FristItem

    ''' <summary>
    ''' Holds the enum's number; Value casts it back, so the two always agree.
    ''' </summary>
    Public ReadOnly Property ID As Integer

    Protected Friend Sub New(ByVal value As FristValue)
        _ID = value
    End Sub

    Public ReadOnly Property Value As FristValue
        Get
            Return CType(Me.ID, FristValue)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Select Case Me.Value
                Case FristValue.KodeID
                    Return "Kode"
                Case FristValue.Frist
                    Return "Frist"
                Case FristValue.Zusatz
                    Return "Zusatz"
                ' Members not named above, None included, show their enum member name.
                Case Else
                    Return Me.Value.ToString
            End Select
        End Get
    End Property

    Public ReadOnly Property IsSelectable As Boolean
        Get
            Select Case Me.Value
                Case FristValue.None
                    Return False

                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesTextBoxFilter As Boolean
        Get
            Select Case Me.Value
                ' The three named members are exactly those enabling a text box; None and any
                ' other member enable no filter.
                Case FristValue.KodeID,
                     FristValue.Frist,
                     FristValue.Zusatz

                    Return True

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
