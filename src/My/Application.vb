Namespace My

    Partial Friend Class MyApplication

        ''' <summary>My.Settings (last tab, filters, chosen profile) are saved when the program ends.</summary>
        Public Sub New()
            SaveMySettingsOnExit = True
        End Sub

        ''' <summary>The program starts with the main window.</summary>
        Protected Overrides Sub OnCreateMainForm()
            MainForm = New frm_Main
        End Sub

    End Class

End Namespace
