Namespace My

    Partial Friend Class MyApplication

        ''' <summary>The program starts with the main window.</summary>
        Protected Overrides Sub OnCreateMainForm()
            MainForm = New frm_Main
        End Sub

    End Class

End Namespace
