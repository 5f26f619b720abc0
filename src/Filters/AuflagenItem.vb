' Wraps one AuflageValue as a filter item. The constructor stores the value as an integer ID, and
' Value casts it back whenever Name and the filter flags need it. Those flags enable only a text
' box filter for Auflage and Bemerkung, and keep None out of selection.
Namespace Filters
''' <summary>
''' An item of (bibliographic) Auflagen
''' </summary>
Public NotInheritable Class AuflagenItem

    ReadOnly Property ID As Integer
    ReadOnly Property Name As String
        Get
            ' Auflage and Bemerkung return fixed names via NameOf, and any other value falls back
            ' to the enum's ToString.
            Select Case Value
                Case AuflageValue.Auflage
                    Return NameOf(AuflageValue.Auflage)
                Case AuflageValue.Bemerkung
                    Return NameOf(AuflageValue.Bemerkung)
            End Select

            Return Value.ToString
        End Get
    End Property
    ReadOnly Property Value As AuflageValue
        Get
            ' Recomputed on every read, with no check that ID is a defined member.
            Return CType(ID, AuflageValue)
        End Get
    End Property
    ReadOnly Property EnablesCheckBoxFilter As Boolean
        Get
            Select Case Value
                Case Else
                    Return False
            End Select
        End Get
    End Property
    ReadOnly Property EnablesComboBoxFilter As Boolean
        Get
            Select Case Value
                Case Else
                    Return False
            End Select
        End Get
    End Property
    ReadOnly Property EnablesTextBoxFilter As Boolean
        Get
            Select Case Value
                ' Check box and combo box filters always return False, so only these two values
                ' get a text box filter.
                Case AuflageValue.Auflage, AuflageValue.Bemerkung
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property
    ReadOnly Property IsSelectable As Boolean
        Get
            Select Case Value
                ' None is the only value kept out of selectable collections.
                Case AuflageValue.None
                    Return False
                Case Else
                    Return True
            End Select
        End Get
    End Property

    Protected Friend Sub New(value As AuflageValue)
        _ID = value
    End Sub

End Class
End Namespace
