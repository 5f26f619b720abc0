' Wraps one KennzeichnungValue as a filter option, giving its label, whether it can be chosen and
' which input control it enables. KodeID, Kennzeichnung and Zusatz all use the text box, and no
' member enables the combo box or check box.
Namespace Filters

Public NotInheritable Class KennzeichnungItem

    ''' <summary>
    ''' Holds the enum's number; Value casts it back, so an ID always maps to the member it came
    ''' from.
    ''' </summary>
    Public ReadOnly Property ID As Integer

    Protected Friend Sub New(ByVal value As KennzeichnungValue)
        _ID = value
    End Sub

    Public ReadOnly Property Value As KennzeichnungValue
        Get
            Return CType(Me.ID, KennzeichnungValue)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Select Case Me.Value
                ' KodeID is shown as "Kode", not as its member name.
                Case KennzeichnungValue.KodeID
                    Return "Kode"
                Case KennzeichnungValue.Kennzeichnung
                    Return "Kennzeichnung"
                Case KennzeichnungValue.Zusatz
                    Return "Zusatz"
                Case Else
                    ' Other members, None included, show their enum member name.
                    Return Me.Value.ToString
            End Select
        End Get
    End Property

    Public ReadOnly Property IsSelectable As Boolean
        Get
            Select Case Me.Value
                ' None is the only member excluded from selection.
                Case KennzeichnungValue.None
                    Return False

                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesTextBoxFilter As Boolean
        Get
            Select Case Me.Value
                ' The three labelled members are the ones enabling a text box; None enables no
                ' filter at all.
                Case KennzeichnungValue.KodeID,
                     KennzeichnungValue.Kennzeichnung,
                     KennzeichnungValue.Zusatz

                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesComboBoxFilter As Boolean
        Get
            ' Only Case Else is present, so every member returns False here.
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
