Imports Atlas

''' <summary>The local profile database, the chosen profile at the start, the settings window.</summary>
Public Class ProfileTests
    Implements IDisposable

    ''' <summary>
    ''' Tests the local SQLite profile store, the profile the main window picks at start, and the
    ''' settings window. Each test gets a new temp folder for the profile file, which is set in the
    ''' settings together with selected server 0, and a freshly reset MariaDB test database that
    ''' profiles can point at. Local and Table are the same store that the windows are given, so the
    ''' tests read back through SettingsClientCollection what the windows wrote. Dispose closes only
    ''' the connection, and the folder is left in place.
    ''' </summary>
    Private ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath, "thebe-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Local As Connector.Connection
    Private ReadOnly Table As New Thebe.DbConnection.LocalDb.Table

    Public Sub New()
        Thebe.My.MySettings.Default.Global_DatabaseDirectory = Folder
        ' 0 means no profile is chosen, which is the case the first test starts from.
        Thebe.My.MySettings.Default.Global_SelectedServer = 0
        IO.Directory.CreateDirectory(Folder)
        Local = New Connector.Connection(New Connector.ConnectionData(DatabaseType.SQLite, IO.Path.Combine(Folder, "Thebe.sqlite")))
        Db.Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Local.Dispose()
    End Sub

    <Fact>
    Public Sub StartTakesTheChosenProfileOrTheDefaults()
        Using f As New frm_Main
            ' Before it is shown, a window without a profile holds default connection data: the
            ' SQL Server type and ID 0.
            Assert.Equal(DatabaseType.SQLServer, f.Connection.DatabaseType)
            Assert.Equal(0L, f.Connection.SettingsID)
            ' With no profile the start asks for one, once; a second window is let go without its owner.
            ' Esc comes through the message loop, where the window that it may open is seen.
            Dim Windows = Ui.Run(Sub() Ui.Show(f), Sub(w)
                                                       If Ui.Seen.Count > 1 Then w.Owner = Nothing
                                                       w.BeginInvoke(Sub() Ui.Key(w, Keys.Escape))
                                                   End Sub)
            ' Only the settings window appeared while the main window was shown.
            Assert.Equal({"Thebe | Einstellungen"}, Windows)
        End Using
        Dim First = New SettingsClientCollection(Local, Table).Add(Db.Profile())
        Dim Second = New SettingsClientCollection(Local, Table).Add(Db.Profile())
        ' Two profiles are stored and the second is chosen by ID, so the window has to pick that
        ' one and not the first.
        Thebe.My.MySettings.Default.Global_SelectedServer = CInt(Second.SettingsID)
        Using f As New frm_Main
            Assert.Equal(Second.SettingsID, f.Connection.SettingsID)
            ' Connecting reaches the test database that the constructor reset.
            Assert.Equal(ConnectionState.Open, f.Connection.Connect)
        End Using
    End Sub

    <Fact>
    Public Sub SettingsWindowAddsSavesCopiesAndDeletesProfiles()
        Using f As New frm_Settings_LocalDB(Local, Table, 0L)
            Ui.Show(f)
            ' Run closes any window that the add command opens.
            Ui.Run(Sub() f.tsb_AddNew.PerformClick())
            Assert.Equal("Neue Verbindung", f.tb_Description.Text)

            f.tb_Description.Text = "Werk"
            f.cb_DatabaseType.SelectedValue = CInt(DatabaseType.MySQL)
            f.tb_PortNumber.Text = "3306"
            ' Each tab is selected before its fields are set, as a user would go through them.
            f.tc_Settings.SelectedTab = f.tp_FileServerConnection
            f.tb_FileServer_HostName.Text = "ftp.werk"
            f.tc_Settings.SelectedTab = f.tp_Programm
            f.cb_Sortierung_Mittel.SelectedValue = CInt(SortierungValue.TypBezeichnung)
            f.tc_Settings.SelectedTab = f.tp_EMail
            f.tb_EMailAdresse.Text = "werk@example.org"
            ' The restart notice is answered Cancel, and after that no restart is flagged.
            Dim Texts = Ui.Run(Sub() f.tsb_Save.PerformClick(), DialogResult.Cancel)
            Assert.Contains("Die Einstellungen wurden aktualisiert, Programm bitte neu starten.", Texts)
            Assert.False(f.RestartRequired)
            Dim Saved = New SettingsClientCollection(Local, Table).Single
            ' A tuple compares four saved fields in one assertion.
            Assert.Equal(("Werk", DatabaseType.MySQL, 3306, "ftp.werk"), (Saved.Description, Saved.DatabaseType, Saved.PortNumber, Saved.FileServerHostName))

            Ui.Run(Sub() f.tsb_Copy.PerformClick())
            Assert.Equal({"Werk", "Werk (Kopie)"}, New SettingsClientCollection(Local, Table).Select(Function(q) q.Description).ToArray)
            ' The copy gets (Kopie) appended to its description, keeps the other fields such as
            ' the e-mail address, and becomes the entry shown.
            Assert.Equal(("Werk (Kopie)", "werk@example.org"), (f.tb_Description.Text, f.tb_EMailAdresse.Text))

            Ui.Run(Sub() f.tsb_Delete.PerformClick(), DialogResult.Yes)
            Assert.Equal({"Werk"}, New SettingsClientCollection(Local, Table).Select(Function(q) q.Description).ToArray)
            ' After the copy is deleted, the form shows the original again, including its sort
            ' setting.
            Assert.Equal(CInt(SortierungValue.TypBezeichnung), f.cb_Sortierung_Mittel.SelectedValue)

            Ui.Run(Sub() f.tsb_Save.PerformClick(), DialogResult.OK)
            ' When the same notice is answered OK, a restart is flagged and the window closes.
            Assert.True(f.RestartRequired)
            Assert.False(f.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectionTestReachesTheServerAndTheFileServer()
        ' Call discards the returned item; the stored profile gives the window the test database
        ' to test against.
        Call New SettingsClientCollection(Local, Table).Add(Db.Profile())
        Using f As New frm_Settings_LocalDB(Local, Table, 0L)
            Ui.Show(f)
            ' Clicking lbl_Settings starts the connection check, and each check shows exactly one
            ' message.
            Assert.Equal({"Die Verbindungsdaten sind korrekt."}, Ui.Run(Sub() Ui.Click(f.lbl_Settings)))
            f.tb_LoginPassword.Text = "falsch"
            Assert.Equal({"Die Verbindungsdaten sind NICHT korrekt."}, Ui.Run(Sub() Ui.Click(f.lbl_Settings)))

            f.tc_Settings.SelectedTab = f.tp_FileServerConnection
            ' The file server is expected to be plain FTP on the local host at port 2121, with the
            ' same user and password as the database.
            f.cb_FileServer_Protocol.SelectedValue = CInt(WinSCP.Protocol.Ftp)
            f.cb_FileServer_FtpSecure.SelectedValue = CInt(WinSCP.FtpSecure.None)
            f.tb_FileServer_HostName.Text = Db.Host
            f.tb_FileServer_PortNumber.Text = "2121"
            f.tb_FileServer_UserName.Text = "thebe"
            f.tb_FileServer_Password.Text = "thebe"
            Assert.Equal({"Die Verbindungsdaten sind korrekt."}, Ui.Run(Sub() Ui.Click(f.lbl_Settings)))
            f.tb_FileServer_Password.Text = "falsch"
            ' A failed file server login is reported by its error text, which starts with
            ' Connection failed, and not by the fixed message.
            Assert.StartsWith("Connection failed", Ui.Run(Sub() Ui.Click(f.lbl_Settings)).Single)
        End Using
    End Sub

    <Fact>
    Public Sub EscapeClosesTheSettingsWindow()
        Using f As New frm_Settings_LocalDB(Local, Table, 0L)
            Ui.Show(f)
            ' Escape arrives through OnKeyDown, as it would with KeyPreview, and hides the window.
            Ui.Key(f, Keys.Escape)
            Assert.False(f.Visible)
        End Using
    End Sub

End Class
