' Wraps one GenehmigungValue as a filter option for a list, giving its label, whether it can be
' chosen and which single input control it enables. Verwendbar_Ja and Verwendbar_Nein use the
' check box, Mittel the combo box, and ZusatzText and AdressIDBBR the text box.
Namespace Filters

Public NotInheritable Class GenehmigungItem

    ''' <summary>
    ''' Stores the enum's number; Value casts it back.
    ''' </summary>
    Public ReadOnly Property ID As Integer

    ''' <summary>
    ''' Carries a value for the caller to search with; it starts as Nothing and no member of this
    ''' class reads it.
    ''' </summary>
    Public Property SearchValue As Object = Nothing

    Protected Friend Sub New(ByVal value As GenehmigungValue)
        _ID = value
    End Sub

    Public ReadOnly Property Value As GenehmigungValue
        Get
            Return CType(Me.ID, GenehmigungValue)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Select Case Me.Value
                Case GenehmigungValue.Verwendbar_Ja
                    Return "Verwendbar"
                Case GenehmigungValue.Verwendbar_Nein
                    Return "Nicht verwendbar"
                Case GenehmigungValue.AdressIDBBR
                    Return "Adresse ID"
                ' ZusatzText is labelled as a Betrieb remark and Bemerkung as a BBR remark, so the
                ' label does not follow the member name.
                Case GenehmigungValue.ZusatzText
                    Return "Bemerkung Betrieb"
                Case GenehmigungValue.Bemerkung
                    Return "Bemerkung BBR"
                ' Mittel has no label here, so it shows as "Mittel".
                Case Else
                    Return Me.Value.ToString
            End Select
        End Get
    End Property

    Public ReadOnly Property IsSelectable As Boolean
        Get
            Select Case Me.Value
                ' None is the only member excluded from selection.
                Case GenehmigungValue.None
                    Return False

                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesTextBoxFilter As Boolean
        Get
            Select Case Me.Value
                ' Bemerkung has a label but is not listed, so it enables no filter.
                Case GenehmigungValue.ZusatzText,
                     GenehmigungValue.AdressIDBBR
                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesComboBoxFilter As Boolean
        Get
            Select Case Me.Value
                Case GenehmigungValue.Mittel
                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesCheckBoxFilter As Boolean
        Get
            Select Case Me.Value
                Case GenehmigungValue.Verwendbar_Ja,
                     GenehmigungValue.Verwendbar_Nein
                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

End Class
End Namespace
