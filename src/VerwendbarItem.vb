''' <summary>
''' Wraps one VerwendbarValue as its integer ID and derives a German label from it, along with three
''' flags: the boolean it stands for, whether it can be chosen, and whether it triggers a filter.
''' Both is selectable and maps to True, but it triggers no filter.
''' </summary>
Public NotInheritable Class VerwendbarItem

    Public ReadOnly Property ID As Integer = 0I

    Public ReadOnly Property Text As String
        Get
            Select Case Value
                Case VerwendbarValue.Yes
                    Return "Ja"
                Case VerwendbarValue.No
                    Return "Nein"
                Case VerwendbarValue.Both
                    Return "Beides"
                Case Else
                    Return Value.ToString()
            End Select
        End Get
    End Property

    Public ReadOnly Property State As Boolean
        Get
            ' Every value other than No, including Both and any undefined ID, maps to True.
            Select Case Value
                Case VerwendbarValue.Yes : Return True
                Case VerwendbarValue.No : Return False
                Case Else : Return True
            End Select
        End Get
    End Property

    Public ReadOnly Property IsSelectable As Boolean
        Get
            ' Only Yes, No and Both are selectable; any other member or undefined ID is not.
            Select Case Value
                Case VerwendbarValue.Yes, VerwendbarValue.No, VerwendbarValue.Both : Return True
                Case Else : Return False
            End Select
        End Get
    End Property

    Public ReadOnly Property TriggersFilter As Boolean
        Get
            ' Both returns False here, so it can be selected without triggering a filter.
            Select Case Value
                Case VerwendbarValue.Yes, VerwendbarValue.No : Return True
                Case Else : Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Read from ID each time, so all three flags and Text follow from the constructor's single
    ''' assignment.
    ''' </summary>
    Public ReadOnly Property Value As VerwendbarValue
        Get
            Return CType(ID, VerwendbarValue)
        End Get
    End Property

    Protected Friend Sub New(value As VerwendbarValue)
        ID = CInt(value)
    End Sub

End Class
