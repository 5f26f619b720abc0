' Edits the settings profiles stored in a table of the local database reached through Connection,
' and lets the user add, copy, delete and save them. On Shown the form checks Connection and
' Table, fills the choice lists with Fill_CB and then the profile list with Fill_Settings.
' Choosing a profile in cb_Settings runs Fill_Data, which loads that row into DS and binds the
' input fields to it through BS. Edits set SaveRequired, and tsb_Save writes the bound table back
' through the adapter that Fill_Data created for the database type, then reloads the list.
' lbl_Settings tests the entered database or file server data, and changing the database type or
' protocol enables only the fields that apply to it.
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports System.IO
Imports Atlas.Connector
Imports Atlas.Extensions
Imports Atlas.FileTransfer
Imports Thebe.DbConnection.LocalDb
Imports WinSCP

Partial Public Class frm_Settings_LocalDB
    Inherits System.Windows.Forms.Form

#Region " Constructor "

    ''' <summary>
    ''' Only stores the arguments and does no checks, so Nothing for Connection or Table is accepted
    ''' here and reported by frm_Shown once the form is visible. Without a mode argument,
    ''' DatabaseMode is set to Undefined.
    ''' </summary>
    Public Sub New(ByVal Connection As Connection, ByVal Table As Table, ByVal SettingsID As Int32)

        InitializeComponent()

        Me.Connection = Connection
        Me.Table = Table
        Me.SettingsID = SettingsID
        DatabaseMode = Atlas.DatabaseTypeMode.Undefined

    End Sub

    ''' <summary>
    ''' Same as the Int32 overload, for callers that hold the profile ID as Int64.
    ''' </summary>
    Public Sub New(ByVal Connection As Connection, ByVal Table As Table, ByVal SettingsID As Int64)

        InitializeComponent()

        Me.Connection = Connection
        Me.Table = Table
        Me.SettingsID = SettingsID
        DatabaseMode = Atlas.DatabaseTypeMode.Undefined

    End Sub

    ''' <summary>
    ''' Same as the first overload, but the caller supplies DatabaseMode instead of getting
    ''' Undefined.
    ''' </summary>
    Public Sub New(ByVal Connection As Connection, ByVal Table As Table, ByVal SettingsID As Int32, ByVal DatabaseMode As Atlas.DatabaseTypeMode)

        InitializeComponent()

        Me.Connection = Connection
        Me.Table = Table
        Me.SettingsID = SettingsID
        Me.DatabaseMode = DatabaseMode

    End Sub

    Public Sub New(ByVal Connection As Connection, ByVal Table As Table, ByVal SettingsID As Int64, ByVal DatabaseMode As Atlas.DatabaseTypeMode)

        InitializeComponent()

        Me.Connection = Connection
        Me.Table = Table
        Me.SettingsID = SettingsID
        Me.DatabaseMode = DatabaseMode

    End Sub

#End Region

#Region " Form "

    ''' <summary>
    ''' Sets only the icon, title, style and toolbar images; loading data waits for frm_Shown.
    ''' </summary>
    Private Sub frm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load

        Me.Icon = My.Resources.Settings2_ICO
        Me.Text = Application.ProductName & " | Einstellungen"
        Atlas.Extensions.Extensions_Form.TakeOwnerStyle(Me, False)

        tsb_Save.Image = Atlas.Assets.Settings.Images.Save
        tsb_AddNew.Image = Atlas.Assets.Settings.Images.AddNew
        tsb_Copy.Image = Atlas.Assets.Settings.Images.Copy
        tsb_Delete.Image = Atlas.Assets.Settings.Images.Delete

    End Sub

    ''' <summary>
    ''' The checks run here rather than in Load, so the error boxes and Close act on a form that is
    ''' already shown. Fill_CB must run before Fill_Settings, because Fill_Data binds SelectedValue
    ''' of the combo boxes and needs their lists in place.
    ''' </summary>
    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown

        ' OrElse short-circuits, so ConnectionInitialized is not read when Connection is Nothing.
        If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then
            MessageBox.Show("Connection wurde nicht initialisiert.", Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        If Table Is Nothing Then
            MessageBox.Show("Table wurde nicht initialisiert.", Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Close()
            Exit Sub
        End If

        ' The owner is hidden only after both checks pass. It is shown again in frm_FormClosing.
        Atlas.Extensions.Extensions_Form.HideOwner(Me)
        Fill_CB()
        Fill_Settings(SettingsID)

    End Sub

    ''' <summary>
    ''' Runs on every close path (Escape, the restart prompt after saving, failed checks), so the
    ''' owner becomes visible again.
    ''' </summary>
    Private Sub frm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing

        Atlas.Extensions.Extensions_Form.ShowOwner(Me)

    End Sub

#End Region

#Region " Textbox "

    ''' <summary>
    ''' Shared TextChanged handler for the text fields. It marks the profile as changed and resets
    ''' the port boxes to a default when their text is not an integer. Example: typing "14a" or
    ''' clearing tb_PortNumber makes TryParse fail, so the text becomes 1433 at once. The new text
    ''' raises TextChanged again, parses this time and falls through to SaveRequired. Values written
    ''' in by data binding also pass through here, which is why Fill_Data resets SaveRequired
    ''' afterwards.
    ''' </summary>
    Private Sub Control_TextChanged(sender As Object, e As EventArgs) Handles tb_Description.TextChanged, tb_HostName.TextChanged, tb_PortNumber.TextChanged, tb_InitialDatabase.TextChanged, tb_Login.TextChanged, tb_LoginPassword.TextChanged, tb_FileServer_HostName.TextChanged, tb_FileServer_PortNumber.TextChanged, tb_FileServer_UserName.TextChanged, tb_FileServer_Password.TextChanged, tb_FileServer_RootDirectory.TextChanged, tb_EMailSenderName.TextChanged, tb_EMailAdresse.TextChanged, tb_EMailReplyTo.TextChanged, tb_EMailLogin.TextChanged, tb_EMailPassword.TextChanged, tb_EMailSmtpServer.TextChanged, tb_EMailSmtpPort.TextChanged, tb_FileServer_RootDirectory_Website.TextChanged, tb_FileServer_Password_Website.TextChanged, tb_FileServer_UserName_Website.TextChanged, tb_FileServer_PortNumber_Website.TextChanged, tb_FileServer_HostName_Website.TextChanged

        If sender Is Nothing OrElse TryCast(sender, TextBox) Is Nothing Then Exit Sub

        Select Case True

            Case sender Is tb_PortNumber
                With CType(sender, TextBox)
                    If Not Integer.TryParse(.Text, Nothing) Then .Text = 1433
                End With

            Case sender Is tb_FileServer_PortNumber
                With CType(sender, TextBox)
                    If Not Integer.TryParse(.Text, Nothing) Then .Text = 21
                End With

            Case sender Is tb_FileServer_PortNumber_Website
                With CType(sender, TextBox)
                    If Not Integer.TryParse(.Text, Nothing) Then .Text = 21
                End With

        End Select

        SaveRequired = True

    End Sub

    ''' <summary>
    ''' Shared SelectedIndexChanged handler. Profile switching exits early; the other boxes adjust
    ''' dependent fields and then mark the profile as changed.
    ''' </summary>
    Private Sub Control_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_Settings.SelectedIndexChanged, cb_DatabaseType.SelectedIndexChanged, cb_FileServer_Protocol.SelectedIndexChanged, cb_FileServer_FtpSecure.SelectedIndexChanged, cb_FileServer_FtpMode.SelectedIndexChanged, cb_FileServer_OverwriteMode.SelectedIndexChanged, cb_Sortierung_Duenger.SelectedIndexChanged, cb_Sortierung_Mittel.SelectedIndexChanged, cb_FileServer_OverwriteMode_Website.SelectedIndexChanged, cb_FileServer_FtpMode_Website.SelectedIndexChanged, cb_FileServer_FtpSecure_Website.SelectedIndexChanged, cb_FileServer_Protocol_Website.SelectedIndexChanged

        If sender Is Nothing OrElse TryCast(sender, ComboBox) Is Nothing Then Exit Sub

        Select Case True

            ' Fill_Settings clears SettingsLoaded while it replaces the list, so the selection
            ' events raised by that rebinding do not load a row. The early Exit Sub skips
            ' SaveRequired, because switching profiles is not an edit.
            Case sender Is cb_Settings
                If Not SettingsLoaded Then Exit Sub
                If SelectedItem Is Nothing Then Exit Sub
                Fill_Data()
                Exit Sub

            Case sender Is cb_DatabaseType

                With DatabaseType

                    If DatabaseType Is Nothing Then Exit Sub

                    ' The host box stays on for every type, since it holds either the server name
                    ' or the database file path. Port, database and login apply only to SQL types,
                    ' and the password box follows PasswordUsable.
                    tb_HostName.Enabled = True
                    tb_PortNumber.Enabled = .IsSql
                    tb_InitialDatabase.Enabled = .IsSql
                    tb_Login.Enabled = .IsSql
                    tb_LoginPassword.Enabled = .PasswordUsable

                    ' The port box and the file button share one spot on the form. Their z-order
                    ' decides which one is visible: the port for SQL types, the file picker
                    ' otherwise.
                    If .IsSql Then
                        tb_PortNumber.BringToFront()
                        btn_SelectDatabaseFile.SendToBack()
                    Else
                        tb_PortNumber.SendToBack()
                        btn_SelectDatabaseFile.BringToFront()
                    End If

                    If .IsSql Then btn_SelectDatabaseFile.SendToBack() Else btn_SelectDatabaseFile.BringToFront()
                    ' The field is bound with OnPropertyChanged, so clearing it also writes an
                    ' empty password into the loaded row.
                    If Not .PasswordUsable Then tb_LoginPassword.Clear()
                    ' For file-based types, tb_HostName holds a file path, which btn_Click fills
                    ' in, so the label changes to match.
                    If .IsSql Then lbl_HostNamePortNumber.Text = "Server / Port" Else lbl_HostNamePortNumber.Text = "Datei"

                End With

            ' FTP enables the encryption and mode boxes. SFTP and WebDAV disable them and set
            ' encryption to the None entry, so the row does not keep an FTP encryption choice for
            ' another protocol. Setting SelectedValue raises this handler again for
            ' cb_FileServer_FtpSecure.
            Case sender Is cb_FileServer_Protocol
                If Protocol Is Nothing Then Exit Sub

                Select Case Protocol.Value

                    Case WinSCP.Protocol.Ftp
                        With cb_FileServer_FtpSecure
                            .Enabled = True
                        End With
                        With cb_FileServer_FtpMode
                            .Enabled = True
                        End With

                    Case WinSCP.Protocol.Sftp
                        With cb_FileServer_FtpSecure
                            .Enabled = False
                            .SelectedValue = FtpSecureCollection.GetNone.ID
                        End With
                        With cb_FileServer_FtpMode
                            .Enabled = False
                        End With

                    Case WinSCP.Protocol.Webdav
                        With cb_FileServer_FtpSecure
                            .Enabled = False
                            .SelectedValue = FtpSecureCollection.GetNone.ID
                        End With
                        With cb_FileServer_FtpMode
                            .Enabled = False
                        End With

                End Select

            ' These boxes have no dependent fields and no check, so they go straight to
            ' SaveRequired.
            Case sender Is cb_FileServer_FtpSecure,
                     sender Is cb_FileServer_FtpMode,
                     sender Is cb_FileServer_OverwriteMode

            ' Mirrors the cb_FileServer_Protocol case for the second file server block, which uses
            ' the _Website controls.
            Case sender Is cb_FileServer_Protocol_Website
                With Protocol_Website
                    If Protocol_Website Is Nothing Then Exit Sub

                    Select Case .Value

                        Case WinSCP.Protocol.Ftp
                            With cb_FileServer_FtpSecure_Website
                                .Enabled = True
                            End With
                            With cb_FileServer_FtpMode_Website
                                .Enabled = True
                            End With

                        Case WinSCP.Protocol.Sftp
                            With cb_FileServer_FtpSecure_Website
                                .Enabled = False
                                .SelectedValue = FtpSecureCollection.GetNone.ID
                            End With
                            With cb_FileServer_FtpMode_Website
                                .Enabled = False
                            End With

                        Case WinSCP.Protocol.Webdav
                            With cb_FileServer_FtpSecure_Website
                                .Enabled = False
                                .SelectedValue = FtpSecureCollection.GetNone.ID
                            End With
                            With cb_FileServer_FtpMode_Website
                                .Enabled = False
                            End With

                    End Select

                End With

            ' The checks in this and the following cases skip SaveRequired while the box has no
            ' valid selection.
            Case sender Is cb_FileServer_FtpSecure_Website

                If FtpSecure_Website Is Nothing Then Exit Sub

            Case sender Is cb_FileServer_FtpMode_Website
                If FtpMode_Website Is Nothing Then Exit Sub

            Case sender Is cb_FileServer_OverwriteMode_Website
                If OverwriteMode_Website Is Nothing Then Exit Sub

            Case sender Is cb_Sortierung_Duenger

                If SortierungDuenger Is Nothing Then Exit Sub

            Case sender Is cb_Sortierung_Mittel

                If SortierungMittel Is Nothing Then Exit Sub

        End Select

        ' Reached by every box except cb_Settings and the cases that exit early.
        SaveRequired = True

    End Sub

#End Region

#Region " ToolStripButton "

    ''' <summary>
    ''' Shared toolbar handler. The wait cursor is reset in Finally, which also runs for each Exit
    ''' Sub inside the Try, and any exception is shown in a message box.
    ''' </summary>
    Private Sub tsb_Click(sender As Object, e As EventArgs) Handles tsb_Save.Click, tsb_AddNew.Click, tsb_Copy.Click, tsb_Delete.Click

        If sender Is Nothing OrElse TryCast(sender, ToolStripButton) Is Nothing Then Exit Sub

        Try

            Me.Cursor = Cursors.WaitCursor

            Select Case True

                Case sender Is tsb_Save

                    If SelectedItem Is Nothing Then MessageBox.Show("SelectedItem wurde nicht initialisiert.", sender.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error) : Exit Sub
                    ' The ID is saved before the reload so that Fill_Settings selects the same
                    ' profile again.
                    SettingsID = SelectedItem.SettingsID
                    ' EndEdit commits the pending edit of BS into the DataTable, so the adapter
                    ' sees the row as modified.
                    BS.EndEdit()

                    ' Picks the same adapter type that Fill_Data created for this connection.
                    ' Update runs the commands built by the command builder. Other database types
                    ' leave without saving anything.
                    Select Case Connection.DatabaseType
                        Case Atlas.DatabaseType.OLEDB
                            DA_Oledb.Update(CType(BS.DataSource, DataTable))
                        Case Atlas.DatabaseType.SQLite
                            DA_SQLite.Update(CType(BS.DataSource, DataTable))
                        Case Else
                            Exit Sub
                    End Select

                    ' AcceptChanges marks the rows as unchanged. The list is then rebuilt, because
                    ' the description shown in cb_Settings may have changed.
                    DS.AcceptChanges()
                    Fill_Settings(SettingsID)
                    ' OK sets RestartRequired and closes the form. Cancel keeps the form open with
                    ' the saved profile selected.
                    RestartRequired = (MessageBox.Show("Die Einstellungen wurden aktualisiert, Programm bitte neu starten.", Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Information) = DialogResult.OK)

                    If RestartRequired Then Me.Close() : Exit Sub

                Case sender Is tsb_AddNew

                    ' Adds a row filled with Defaults.SettingsClient. An ID of zero or less counts
                    ' as a failed insert; otherwise the list reloads with the new profile
                    ' selected.
                    Dim NewItem As SettingsClientItem = New SettingsClientCollection(Connection, Table).Add(Defaults.SettingsClient)
                    If NewItem Is Nothing OrElse Not NewItem.SettingsID > 0 Then MessageBox.Show("NewItem wurde nicht initialisiert.", sender.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error) : Exit Sub
                    Fill_Settings(NewItem.SettingsID)

                Case sender Is tsb_Copy

                    If SelectedItem Is Nothing Then MessageBox.Show("SelectedItem wurde nicht initialisiert.", sender.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error) : Exit Sub
                    ' Copy returns the copied profile, and its SettingsID selects it after the
                    ' reload.
                    Dim NewItem As Atlas.DbConnection.LocalDb.Connection = SelectedItem.Copy(Connection)
                    If NewItem Is Nothing Then MessageBox.Show("NewItem wurde nicht initialisiert.", sender.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error) : Exit Sub
                    Fill_Settings(NewItem.SettingsID)

                Case sender Is tsb_Delete

                    If SelectedItem Is Nothing Then MessageBox.Show("SelectedItem wurde nicht initialisiert.", sender.ToString, MessageBoxButtons.OK, MessageBoxIcon.Error) : Exit Sub
                    ' Answering No aborts before anything is deleted.
                    If MessageBox.Show("Einstellungen " & SelectedItem.Description & " wirklich löschen?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then Exit Sub
                    SelectedItem.Delete(Connection)
                    ' Passing ID 0 makes Fill_Settings fall back to the first entry of the sorted
                    ' list, unless a profile has ID 0.
                    Fill_Settings(0)

                Case Else

            End Select


        Catch ex As Exception
            MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region " Button "

    ''' <summary>
    ''' Lets the user pick or create a database file for file-based types and writes its path into
    ''' tb_HostName.
    ''' </summary>
    Private Sub btn_Click(sender As Object, e As EventArgs) Handles btn_SelectDatabaseFile.Click

        Select Case True

            Case sender Is btn_SelectDatabaseFile

                With DatabaseType

                    If DatabaseType Is Nothing Then Exit Sub

                    ' Server types have no file to choose, so the button does nothing for them.
                    Select Case .Value
                        Case Atlas.DatabaseType.SQLServer, Atlas.DatabaseType.MySQL
                            Exit Sub
                    End Select

                    ' The dialog starts in the folder of the current DatabaseFile, or on the
                    ' desktop when there is none.
                    Dim Directory As DirectoryInfo = If(DatabaseFile Is Nothing, New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.Desktop)), DatabaseFile.Directory)

                    Dim FileType As Atlas.Dialog.FileTypeValue

                    Dim FileName As String

                    Select Case .Value

                        Case Atlas.DatabaseType.OLEDB

                            FileType = Atlas.Dialog.FileTypeValue.Access2010
                            ' The suggested name is the product name followed by the extension
                            ' registered for Access2010, or the current file name if a
                            ' DatabaseFile is set.
                            FileName = If(DatabaseFile Is Nothing, $"{Application.ProductName}{Atlas.Dialog.FileTypeCollection.GetByValue(Atlas.Dialog.FileTypeValue.Access2010).Extension}", DatabaseFile.Name)

                        Case Atlas.DatabaseType.SQLite

                            FileType = Atlas.Dialog.FileTypeValue.Sqlite
                            FileName = If(DatabaseFile Is Nothing, $"{Application.ProductName}{Atlas.Dialog.FileTypeCollection.GetByValue(Atlas.Dialog.FileTypeValue.Sqlite).Extension}", DatabaseFile.Name)

                        Case Else
                            Exit Sub

                    End Select

                    Dim File As FileInfo = Nothing

                    ' Yes opens an existing file, No asks for a save path for a new file, and
                    ' Cancel aborts.
                    Select Case MessageBox.Show("Vorhandene Konfigurationsdatei verwenden?", Application.ProductName, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

                        Case DialogResult.Yes
                            File = Atlas.Dialog.Open.File("Konfigurationsdatei auswählen.",
                                                         FileType,
                                                         Path.Combine(Directory.FullName, FileName))

                        Case DialogResult.No
                            File = Atlas.Dialog.Save.File("Konfigurationsdatei auswählen.",
                                                         FileType,
                                                         Path.Combine(Directory.FullName, FileName))

                        Case Else
                            Exit Sub

                    End Select

                    ' A dialog that returns Nothing leaves the current path unchanged.
                    If File Is Nothing Then Exit Sub

                    ' The bound HostName column gets the path, and TextChanged marks the profile
                    ' as changed.
                    tb_HostName.Text = File.FullName

                End With


            Case Else

        End Select

    End Sub


#End Region

#Region " Label "

    ''' <summary>
    ''' The label works as a test button for whichever tab is selected. Other tabs do nothing, and
    ''' errors from either test are shown in a message box.
    ''' </summary>
    Private Sub lbl_Click(sender As Object, e As EventArgs) Handles lbl_Settings.Click

        If sender Is Nothing OrElse TryCast(sender, Label) Is Nothing Then Exit Sub

        Select Case True

            Case sender Is lbl_Settings

                Try

                    Select Case tc_Settings.SelectedTab.Name

                        Case tp_ConnectionData.Name

                            Dim Data As Atlas.Connector.ConnectionData = ConnectionData
                            ' If ConnectionData is Nothing, the test ends without a message.
                            If Data Is Nothing Then Exit Sub

                            ' This local Connection shadows the form's Connection field. Using
                            ' disposes only the test connection, so the form's own connection
                            ' stays open.
                            Using Connection As New Connection(Data)
                                ' Any state other than Open is reported as wrong data.
                                Select Case Connection.Connect

                                    Case ConnectionState.Open
                                        MessageBox.Show("Die Verbindungsdaten sind korrekt.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

                                    Case Else
                                        MessageBox.Show("Die Verbindungsdaten sind NICHT korrekt.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

                                End Select

                            End Using

                        Case tp_FileServerConnection.Name

                            ' Session.Open throws when the connection fails, and the Catch below
                            ' shows that message. A successful open reports the data as correct.
                            Using Session As New WinSCP.Session
                                Session.Open(SessionOptions.WinSCP_SessionOptions)
                                If Session.Opened Then
                                    MessageBox.Show("Die Verbindungsdaten sind korrekt.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If

                            End Using

                        Case Else
                            Exit Sub

                    End Select

                Catch ex As Exception
                    MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

                End Try

            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' The hand cursor marks lbl_Settings as clickable.
    ''' </summary>
    Private Sub lbl_MouseHover(sender As Object, e As EventArgs) Handles lbl_Settings.MouseHover

        If sender Is Nothing OrElse TryCast(sender, Label) Is Nothing Then Exit Sub
        CType(sender, Label).Cursor = Cursors.Hand

    End Sub

    Private Sub lbl_MouseLeave(sender As Object, e As EventArgs) Handles lbl_Settings.MouseLeave

        If sender Is Nothing OrElse TryCast(sender, Label) Is Nothing Then Exit Sub
        CType(sender, Label).Cursor = Cursors.Default

    End Sub

#End Region

#Region " Functions "

    ''' <summary>
    ''' Rebuilds the profile list from the table, sorted by Description and then SettingsID. The
    ''' input group box stays disabled until Fill_Data has loaded a row. Then the profile with the
    ''' given ID is selected, or the first entry if there is no such profile.
    ''' </summary>
    Private Sub Fill_Settings(ByVal ID As Int64)

        ' Setting DataSource below raises SelectedIndexChanged, and this flag keeps that event
        ' from calling Fill_Data with a half-built list.
        SettingsLoaded = False
        gb_ConnectionData.Enabled = False

        With cb_Settings
            .DataSource = (From Item In New SettingsClientCollection(Connection, Table) Order By Item.Description, Item.SettingsID).ToList()
            .ValueMember = NameOf(SettingsClientItem.SettingsID)
            .DisplayMember = NameOf(SettingsClientItem.Description)
            ' Clears the selection that binding makes automatically, so the selection below raises
            ' a real change.
            .SelectedItem = Nothing
            ' Makes the drop-down ten rows tall.
            .DropDownHeight = .ItemHeight * 10

            ' Set before the selection below, so that selection goes through the handler into
            ' Fill_Data.
            SettingsLoaded = True

            ' With an empty list nothing is selected, no row is loaded and the group box stays
            ' disabled.
            If .Items.Count > 0 Then
                ' Example: after saving profile 7, the query finds it and selects 7. After a
                ' delete, ID 0 usually finds nothing, so index 0, the first profile by
                ' description, is selected.
                Dim Collection As IEnumerable(Of SettingsClientItem) = (From Item In CType(.DataSource, List(Of SettingsClientItem)) Where Item.SettingsID = ID)
                If Collection IsNot Nothing AndAlso Collection.HasAny Then
                    .SelectedValue = Collection.First.SettingsID
                Else
                    .SelectedIndex = 0
                End If
            End If
        End With

    End Sub

    ''' <summary>
    ''' Fills the choice lists. Every combo box gets a list of its own, so that the selections do not
    ''' follow each other.
    ''' </summary>
    Private Sub Fill_CB()

        SetItems(cb_DatabaseType, New DatabaseTypeCollection)
        ' Each main/website pair gets separate collection instances, as described above.
        For Each Box In {cb_FileServer_Protocol, cb_FileServer_Protocol_Website}
            SetItems(Box, New ProtocolCollection)
        Next
        For Each Box In {cb_FileServer_FtpSecure, cb_FileServer_FtpSecure_Website}
            SetItems(Box, New FtpSecureCollection)
        Next
        For Each Box In {cb_FileServer_FtpMode, cb_FileServer_FtpMode_Website}
            SetItems(Box, New FtpModeCollection)
        Next
        For Each Box In {cb_FileServer_OverwriteMode, cb_FileServer_OverwriteMode_Website}
            SetItems(Box, New OverwriteModeCollection)
        Next
        For Each Box In {cb_Sortierung_Mittel, cb_Sortierung_Duenger}
            SetItems(Box, New SortierungCollection)
        Next

    End Sub

    ''' <summary>
    ''' Copies the items into a List(Of Object), because DataSource needs an IList. Text is
    ''' displayed, and ID is the value that Fill_Data binds to the table columns through
    ''' SelectedValue.
    ''' </summary>
    Private Shared Sub SetItems(Box As ComboBox, Items As IEnumerable)

        Box.DataSource = Items.Cast(Of Object).ToList
        Box.DisplayMember = "Text"
        Box.ValueMember = "ID"

    End Sub

    ''' <summary>
    ''' Loads the row of the selected profile into DS and binds the fields to it through BS, so that
    ''' tsb_Save writes the changes back through the adapter of the local database.
    ''' </summary>
    Private Sub Fill_Data()

        ' The table and key names go into the SQL text, while the ID is passed as a parameter.
        Dim SelectCommand As String = $"SELECT * FROM {Table.Name} WHERE {Table.PrimaryKey}=@SettingsID"
        ' A new DataSet for each load discards any unsaved changes of the previous profile.
        DS = New DataSet

        Select Case Connection.DatabaseType
            Case Atlas.DatabaseType.OLEDB
                DA_Oledb = New OleDbDataAdapter(SelectCommand, Connection.OleDbConnection)
                DA_Oledb.SelectCommand.Parameters.AddWithValue("@SettingsID", SelectedItem.SettingsID)
                ' The builder is not used again, but attaching it to the adapter lets it generate
                ' the insert, update and delete commands that Update uses in tsb_Save. It can do
                ' this because SELECT * includes the primary key.
                Dim Builder As New OleDbCommandBuilder(DA_Oledb)
                DA_Oledb.Fill(DS)
            Case Atlas.DatabaseType.SQLite
                DA_SQLite = New SQLiteDataAdapter(SelectCommand, Connection.SQLiteConnection)
                DA_SQLite.SelectCommand.Parameters.AddWithValue("@SettingsID", SelectedItem.SettingsID)
                Dim Builder As New SQLiteCommandBuilder(DA_SQLite)
                DA_SQLite.Fill(DS)
            ' For other database types no row is loaded, BS is not rebuilt and the group box stays
            ' disabled.
            Case Else
                Exit Sub
        End Select

        ' Tables(0) holds the single row with the selected key, or no rows if that ID has gone.
        BS = New BindingSource With {.DataSource = DS.Tables(0)}

        ' Each entry is a tuple of the control, the control property, and the table column bound
        ' to it.
        Dim Fields As New List(Of (Control, String, String)) From {
            (tb_Description, "Text", "Description"), (cb_DatabaseType, "SelectedValue", "DatabaseType"), (tb_HostName, "Text", "HostName"),
            (tb_PortNumber, "Text", "PortNumber"), (tb_InitialDatabase, "Text", "InitialDatabase"), (tb_Login, "Text", "UserName"),
            (tb_LoginPassword, "Text", "Password"), (cb_Sortierung_Mittel, "SelectedValue", "SortierungMittel"), (cb_Sortierung_Duenger, "SelectedValue", "SortierungDuenger"),
            (tb_EMailSenderName, "Text", "EMailSenderName"), (tb_EMailAdresse, "Text", "EMailAdresse"), (tb_EMailReplyTo, "Text", "EMailReplyTo"),
            (tb_EMailLogin, "Text", "EMailLogin"), (tb_EMailPassword, "Text", "EMailPassword"), (tb_EMailSmtpServer, "Text", "EMailSmtpServer"),
            (tb_EMailSmtpPort, "Text", "EMailSmtpPort"), (cbox_EMailSmtpAuth, "Checked", "EMailSmtpAuth")}
        ' Builds the file server fields from their names. Example: Suffix "_Website" with Field
        ' "HostName" binds tb_FileServer_HostName_Website.Text to the column
        ' FileServerHostName_Website. First throws if no control has the generated name.
        For Each Suffix In {"", "_Website"}
            For Each Field In {"HostName", "PortNumber", "UserName", "Password", "RootDirectory"}
                Fields.Add((Controls.Find($"tb_FileServer_{Field}{Suffix}", True).First, "Text", $"FileServer{Field}{Suffix}"))
            Next
            For Each Field In {"Protocol", "FtpMode", "FtpSecure", "OverwriteMode"}
                Fields.Add((Controls.Find($"cb_FileServer_{Field}{Suffix}", True).First, "SelectedValue", $"FileServer{Field}{Suffix}"))
            Next
        Next

        ' Fields are bound again on every profile change. Clear comes first because binding a
        ' property that is already bound throws. OnPropertyChanged writes each change to the row
        ' at once.
        For Each Field In Fields
            Field.Item1.DataBindings.Clear()
            Field.Item1.DataBindings.Add(Field.Item2, BS, Field.Item3, True, DataSourceUpdateMode.OnPropertyChanged)
        Next

        tsl_SettingsID.Text = $"ID: {SelectedItem.SettingsID}"
        gb_ConnectionData.Enabled = True
        ' Reset after binding, because the bound values raised TextChanged and
        ' SelectedIndexChanged, which set the flag.
        SaveRequired = False

    End Sub

    ''' <summary>
    ''' KeyPreview is set, so the form gets these keys before its controls do.
    ''' </summary>
    Private Sub frm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        ' Escape closes the form, so FormClosing shows the owner again. F1 and F2 open modal
        ' support dialogs owned by this form, and F12 calls RunDirect with an empty argument.
        Select Case e.KeyCode

            Case Keys.Escape
                Me.Close()
            Case Keys.F1
                Using f As New Atlas.frm_Info(This.I.SupportInfo)
                    f.ShowDialog(Me)
                End Using
            Case Keys.F2
                Using f As New Atlas.frm_Problemerfassung(This.I.SupportInfo)
                    f.ShowDialog(Me)
                End Using
            Case Keys.F12
                Atlas.Install.Software.RustDesk.RunDirect("")

        End Select

    End Sub

#End Region

End Class
