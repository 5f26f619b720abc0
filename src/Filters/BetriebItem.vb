Namespace Filters

''' <summary>
''' Filter option wrapping one BetriebValue. The Ja/Nein pairs use the check box, the other members
''' the text box.
''' </summary>
Public NotInheritable Class BetriebItem

    ''' <summary>
    ''' Holds the BetriebValue as its Integer; Value casts it back.
    ''' </summary>
    Public ReadOnly Property ID As Integer

    Protected Friend Sub New(ByVal value As BetriebValue)
        _ID = value
    End Sub

    Public ReadOnly Property Value As BetriebValue
        Get
            Return CType(Me.ID, BetriebValue)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Select Case Me.Value
                Case BetriebValue.Aktiv_Ja : Return "Aktiv"
                Case BetriebValue.Aktiv_Nein : Return "Nicht aktiv"
                Case BetriebValue.Mitglied_Ja : Return "Mitglied"
                Case BetriebValue.Mitglied_Nein : Return "Kein Mitglied"
                Case BetriebValue.Rundschreiben_Ja : Return "Rundschreiben"
                Case BetriebValue.Rundschreiben_Nein : Return "Kein Rundschreiben"
                Case BetriebValue.BdBNummer : Return "BdB-Nummer"
                Case BetriebValue.EMail : Return "E-Mail"
                Case BetriebValue.Strasse : Return "Straße"
                ' Members without a text of their own show their enum name.
                Case Else : Return Me.Value.ToString
            End Select
        End Get
    End Property

    Public ReadOnly Property IsSelectable As Boolean
        Get
            ' Only None cannot be chosen.
            Return Me.Value <> BetriebValue.None
        End Get
    End Property

    Public ReadOnly Property EnablesCheckBoxFilter As Boolean
        Get
            Select Case Me.Value
                ' The six Ja/Nein members are exactly the ones filtered with the check box.
                Case BetriebValue.Aktiv_Ja, BetriebValue.Aktiv_Nein, BetriebValue.Mitglied_Ja, BetriebValue.Mitglied_Nein, BetriebValue.Rundschreiben_Ja, BetriebValue.Rundschreiben_Nein
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesComboBoxFilter As Boolean
        Get
            ' No member uses the combo box.
            Return False
        End Get
    End Property

    Public ReadOnly Property EnablesTextBoxFilter As Boolean
        Get
            ' Every selectable member that is not a Ja/Nein pair uses the text box: EMail gives
            ' True, Aktiv_Ja False and None False.
            Return IsSelectable AndAlso Not EnablesCheckBoxFilter
        End Get
    End Property

End Class
End Namespace
