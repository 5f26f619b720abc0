' Wraps one SchutzausruestungValue as a filter option, giving its label, whether it can be chosen
' and which input control it enables. KodeID, Schutzausruestung and Zusatz use the text box; the
' combo box and check box are enabled for no member.
Namespace Filters

Public NotInheritable Class SchutzausruestungItem

    ''' <summary>
    ''' Holds the enum's number; Value casts it back to SchutzausruestungValue.
    ''' </summary>
    Public ReadOnly Property ID As Integer

    Protected Friend Sub New(ByVal value As SchutzausruestungValue)
        _ID = value
    End Sub

    Public ReadOnly Property Value As SchutzausruestungValue
        Get
            Return CType(Me.ID, SchutzausruestungValue)
        End Get
    End Property

    Public ReadOnly Property Name As String
        Get
            Select Case Me.Value
                Case SchutzausruestungValue.KodeID
                    Return "Kode"
                ' The label is spelled with ü, unlike the member name, so anything matching on
                ' Name must use this spelling.
                Case SchutzausruestungValue.Schutzausruestung
                    Return "Schutzausrüstung"
                Case SchutzausruestungValue.Zusatz
                    Return "Zusatz"
                ' None and unnamed members show their enum member name.
                Case Else
                    Return Me.Value.ToString
            End Select
        End Get
    End Property

    Public ReadOnly Property IsSelectable As Boolean
        Get
            Select Case Me.Value
                ' None is the only member excluded from selection.
                Case SchutzausruestungValue.None
                    Return False

                Case Else
                    Return True
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesTextBoxFilter As Boolean
        Get
            Select Case Me.Value
                ' The three labelled members enable the text box; None enables no filter.
                Case SchutzausruestungValue.KodeID,
                     SchutzausruestungValue.Schutzausruestung,
                     SchutzausruestungValue.Zusatz
                    Return True

                Case Else
                    Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property EnablesComboBoxFilter As Boolean
        Get
            ' Only Case Else is present, so these return False for every member.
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
