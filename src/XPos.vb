''' <summary>
''' Hands out consecutive display positions for grid columns: every read of Index gives the next
''' one, starting at 0.
''' </summary>
Friend NotInheritable Class XPos

    Private FieldIndex As Integer = 0

    Public ReadOnly Property Index As Integer
        Get
            FieldIndex += 1
            Return FieldIndex - 1
        End Get
    End Property

End Class
