' Wraps one WirkstoffValue as a filter option, giving its label, whether it can be chosen and
' which input control it enables. Wirkstoff, WirkstoffNr, Bemerkung and CASNumber all use the text
' box; no member enables the combo box or check box.
Namespace Filters

Public NotInheritable Class WirkstoffItem

    ''' <summary>
    ''' Holds the enum's number; Value casts it back to WirkstoffValue.
    ''' </summary>
    Public ReadOnly Property ID As Integer

    Protected Friend Sub New(ByVal value As WirkstoffValue)
        _ID = value
    End Sub

    Public ReadOnly Property Value As WirkstoffValue
        Get
            Return CType(Me.ID, WirkstoffValue)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Select Case Me.Value
                Case WirkstoffValue.Wirkstoff
                    Return "Wirkstoff"
                Case WirkstoffValue.WirkstoffNr
                    Return "Wirkstoff Nr. (PSM Api)"
                Case WirkstoffValue.Bemerkung
                    Return "Bemerkung"
                ' CASNumber is shown as "CAS", so the label is shorter than the member name.
                Case WirkstoffValue.CASNumber
                    Return "CAS"
                Case Else
                    ' Unlabelled members, None included, show their enum member name.
                    Return Me.Value.ToString
            End Select
        End Get
    End Property

    Public ReadOnly Property IsSelectable As Boolean
        Get
            Select Case Me.Value
                ' None is the only member excluded from selection.
                Case WirkstoffValue.None
                    Return False

                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesTextBoxFilter As Boolean
        Get
            Select Case Me.Value
                ' Each of the four labelled members enables the text box, so any selected labelled
                ' item is a text filter.
                Case WirkstoffValue.Bemerkung,
                     WirkstoffValue.Wirkstoff,
                     WirkstoffValue.CASNumber,
                     WirkstoffValue.WirkstoffNr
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
            ' Same here: no member enables the check box.
            Select Case Me.Value

                Case Else
                    Return False
            End Select
        End Get
    End Property

End Class
End Namespace
