''' <summary>
''' Pairs a screen size with a form size. The second constructor takes the form size from an earlier
''' XSize and, when given Nothing, leaves both sizes at their defaults.
''' </summary>
Friend NotInheritable Class XSize
    Public ReadOnly Property ScreenSize As Size = Nothing

    Public ReadOnly Property FormSize As Size = Nothing

    Public Sub New(ScreenSize_ As Size,
                   FormSize_ As Size)

        ScreenSize = ScreenSize_

        FormSize = FormSize_

    End Sub

    Public Sub New(ScreenSize_ As Size,
                   LastFormSize As XSize)

        If LastFormSize Is Nothing Then Exit Sub

        ScreenSize = ScreenSize_

        FormSize = LastFormSize.FormSize

    End Sub

End Class
