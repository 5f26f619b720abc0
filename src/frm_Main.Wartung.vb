''' <summary>The main window's database backup (SQL Server) and maintenance commands.</summary>
Partial Public Class frm_Main

    ''' <summary>The backup of the server database; on MySQL its constructor says that MySQL is not supported.</summary>
    Private Function Sicherung() As Backup.Database
        ' Any database type other than SQL Server takes the MySQL connection.
        Return If(Connection.DatabaseType = Atlas.DatabaseType.SQLServer, New Backup.Database(Connection.SqlConnection), New Backup.Database(Connection.MySqlConnection))
    End Function

    ''' <summary>At the start on SQL Server: asks for a backup when none is younger than seven days.</summary>
    Private Sub CheckBackup()
        ' The start check runs only on SQL Server, so the MySQL path of Sicherung is never reached
        ' from here.
        If Connection.DatabaseType <> Atlas.DatabaseType.SQLServer Then Exit Sub
        Try
            ' The current time is the reference against which the last backup's age is measured.
            Sicherung().CheckBackupIsRequiered(Date.Now)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub tsmi_SicherungErstellen_Click(sender As Object, e As EventArgs) Handles tsmi_SicherungErstellen.Click
        Dim Backup = Sicherung()
        ' The database name is offered as the default description. Accepting it or editing it
        ' gives the text that goes with the backup.
        Dim Description = InputBox("Beschreibung der Sicherung:", Application.ProductName, Connection.InitialDatabase)
        ' An empty entry, including Cancel, becomes Nothing, which leaves the choice of folder to
        ' the server's default.
        Dim Folder = InputBox("Ordner auf dem Server (leer: Standardordner):", Application.ProductName)
        Dim Append = MessageBox.Show("An eine vorhandene Sicherungsdatei anhängen?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
        ' This runs outside a Try, so unlike the other backup commands an error here is not turned
        ' into a message box by this handler.
        Backup.Create(New Backup.Database.Settings(Description, If(Folder.Length = 0, Nothing, New IO.DirectoryInfo(Folder)), Append, False))
    End Sub

    Private Sub tsmi_SicherungenAnzeigen_Click(sender As Object, e As EventArgs) Handles tsmi_SicherungenAnzeigen.Click
        Try
            ' The backup list is read first; the window with its grid is built only when the read
            ' succeeds.
            Dim Table = Sicherung().GetBackups()
            Using f As New Form With {.Text = "Datensicherungen", .Size = New Size(1000, 500), .StartPosition = FormStartPosition.CenterParent}
                f.Controls.Add(New DataGridView With {.Name = "dgv_Backups", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .DataSource = Table})
                f.ShowDialog(Me)
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub tsmi_LetzteSicherung_Click(sender As Object, e As EventArgs) Handles tsmi_LetzteSicherung.Click
        Try
            Dim Last = Sicherung().GetLastBackup()
            ' The DefaultValues date marks that no backup was found, and then no message appears.
            If Last <> Atlas.Common.DefaultValues.DateTime.Sinatra Then MessageBox.Show($"Letzte Sicherung: {Last:dd.MM.yyyy HH:mm}", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Wartung_Click(sender As Object, e As EventArgs) Handles tsmi_TabellenKorrigieren.Click, tsmi_TabellenSql.Click, tsmi_WerteKorrigieren.Click
        ' One handler serves three items. The value correction stands alone, and the table
        ' correction gets True only for the SQL item.
        If sender Is tsmi_WerteKorrigieren Then Maintenance.Server.Database.CorrectValues(Connection) Else Maintenance.Server.Database.CorrectTables(Connection, sender Is tsmi_TabellenSql)
    End Sub

    Private Sub tsmi_AuflagenAnlegen_Click(sender As Object, e As EventArgs) Handles tsmi_AuflagenAnlegen.Click
        ' Create runs on the connection that matches the database type. The message appears only
        ' when it returns True.
        Dim Created = If(Connection.DatabaseType = Atlas.DatabaseType.SQLServer, DbConnection.Database.Tables.tbl_Auflagen.Create(Connection.SqlConnection), DbConnection.Database.Tables.tbl_Auflagen.Create(Connection.MySqlConnection))
        If Created Then MessageBox.Show($"Die Tabelle {DbConnection.Database.Tables.tbl_Auflagen.TableName} ist vorhanden.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

End Class
