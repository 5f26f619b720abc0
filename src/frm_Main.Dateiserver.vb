''' <summary>
''' The main window's file-server commands: the three exports, the folder lists and the backup of
''' the website.
''' </summary>
Partial Public Class frm_Main

    Private Async Sub Export_Click(sender As Object, e As EventArgs) Handles tsmi_ExportServer.Click, tsmi_ExportWebsite.Click, tsmi_ExportBetriebe.Click
        ' One handler serves the three export items. The sender picks the mode, and any sender
        ' other than the server or website item means CustomerServer.
        Dim Mode = If(sender Is tsmi_ExportServer, Api.ExportMode.Server, If(sender Is tsmi_ExportWebsite, Api.ExportMode.Website, Api.ExportMode.CustomerServer))
        Try
            ' RunAsync returns the written files. The message shows their count and then one entry
            ' per line.
            Dim Written = Await New Api.Export(Connection).RunAsync(Mode)
            MessageBox.Show($"Export abgeschlossen ({Written.Count} Dateien):{vbCrLf}{String.Join(vbCrLf, Written)}", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>Shows the folders of a file server.</summary>
    Private Sub Ordner_Click(sender As Object, e As EventArgs) Handles tsmi_OrdnerServer.Click, tsmi_OrdnerWebsite.Click
        Dim Website = sender Is tsmi_OrdnerWebsite
        ' The flag chooses the website or the main file server. Its settings give the FTP root and
        ' host name that the folder lists are built from.
        Dim Server = New Api.Export(Connection).FileServer(Website)
        Dim Folders As New List(Of Atlas.FileManager.FolderData)
        If Website Then
            ' The website has its own folder layout; both variants fill the same list for the
            ' profile's SettingsID.
            FileServer.FileManagerConfiguration.FillFolderData_Website(Folders, CInt(Connection.SettingsID), Server.Settings.FtpRootDirectory, Server.HostName)
        Else
            FileServer.FileManagerConfiguration.FillFolderData(Folders, CInt(Connection.SettingsID), Server.Settings.FtpRootDirectory, Server.HostName)
        End If
        ' The file manager runs modally over the main window and is disposed when it closes.
        Using f As New Atlas.FileManager.frm_FileManager(Server, Folders)
            f.ShowDialog(Me)
        End Using
    End Sub

    Private Sub tsmi_WebsiteBackup_Click(sender As Object, e As EventArgs) Handles tsmi_WebsiteBackup.Click
        Dim Answer = MessageBox.Show("Soll die Sicherung gepackt werden?", Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
        ' Cancel ends here. Yes packs the backup into an archive, and No keeps the plain files.
        If Answer = DialogResult.Cancel Then Exit Sub
        Dim Settings As New WebsiteBackupSettings(New Api.Export(Connection).FileServer(True), Answer = DialogResult.Yes)
        ' The settings' constructor may already set CancellationPending, and then no backup runs.
        If Settings.CancellationPending Then Exit Sub
        ' The website's root folders are filled into the settings from the same connection the
        ' backup uses.
        FileServer.FileManagerConfiguration.FillFolderData_Website(Settings.Lst_RootFolders, CInt(Connection.SettingsID), Settings.Connection.Settings.FtpRootDirectory, Settings.Connection.HostName)
        Try
            Dim Count = Api.WebsiteBackup.Run(Settings)
            ' The message names the archive when the backup was packed, and otherwise the
            ' temporary folder that holds the files.
            MessageBox.Show($"{Count} Dateien gesichert nach {If(Settings.Compress, Settings.ArchivFile.FullName, Settings.TmpDirectory.FullName)}", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
