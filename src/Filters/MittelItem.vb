' Wraps one MittelValue as a filter option, giving its label, whether it can be chosen and which
' input control it enables, and carries search text for it. Verwendbar_Ja and Verwendbar_Nein use
' the check box, Typ the combo box, and the five text members the text box, so each labelled
' member enables exactly one control.
Namespace Filters

Public NotInheritable Class MittelItem

    ''' <summary>
    ''' Stores the enum's number; Value casts it back to MittelValue.
    ''' </summary>
    Public ReadOnly Property ID As Integer

    ''' <summary>
    ''' Initialised to String.Empty rather than Nothing; no member of this class reads it.
    ''' </summary>
    Public Property SearchText As String = String.Empty

    Protected Friend Sub New(ByVal value As MittelValue)
        _ID = value
    End Sub

    Public ReadOnly Property Value As MittelValue
        Get
            Return CType(Me.ID, MittelValue)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Select Case Me.Value
                Case MittelValue.Verwendbar_Ja
                    Return "Verwendbar"
                Case MittelValue.Verwendbar_Nein
                    Return "Nicht verwendbar"
                Case MittelValue.Typ
                    Return "Typ"
                Case MittelValue.Wirkstoff
                    Return "Wirkstoff"
                Case MittelValue.SchadorganismusNebenwirkungen
                    Return "Schad. / Nebenwrk."
                Case MittelValue.Bezeichnung
                    Return "Bezeichnung"
                Case MittelValue.Nebenwirkungen
                    Return "Nebenwirkungen"
                Case MittelValue.Schadorganismus
                    Return "Schadorganismus"
                ' None and any unnamed member show their enum member name, e.g. "None".
                Case Else
                    Return Me.Value.ToString
            End Select
        End Get
    End Property

    Public ReadOnly Property IsSelectable As Boolean
        Get
            Select Case Me.Value
                ' None is the only member that cannot be selected.
                Case MittelValue.None
                    Return False

                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesTextBoxFilter As Boolean
        Get
            Select Case Me.Value
                ' The combined SchadorganismusNebenwirkungen member also enables the text box,
                ' alongside its two separate parts.
                Case MittelValue.Bezeichnung,
                     MittelValue.Nebenwirkungen,
                     MittelValue.Schadorganismus,
                     MittelValue.SchadorganismusNebenwirkungen,
                     MittelValue.Wirkstoff

                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesComboBoxFilter As Boolean
        Get
            Select Case Me.Value
                ' Typ is the only member with a combo box.
                Case MittelValue.Typ
                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesCheckBoxFilter As Boolean
        Get
            Select Case Me.Value
                ' Both Verwendbar members share the check box; only the value tells them apart.
                Case MittelValue.Verwendbar_Ja,
                     MittelValue.Verwendbar_Nein

                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

End Class
End Namespace
