Imports Atlas
Imports Atlas.Extensions

''' <summary>
''' The main window: the start of the program. It builds the program information, opens the local
''' profile database, connects to the server of the chosen profile and offers every job through
''' its menu.
''' </summary>
Public Class frm_Main

    ''' <summary>The local database of the connection profiles.</summary>
    Public ReadOnly Property LocalConnection As Connector.Connection
    Public ReadOnly Property Table As New DbConnection.LocalDb.Table
    ''' <summary>The chosen profile; it is the server connection.</summary>
    Public Property Connection As SettingsClientItem

    Public Sub New()
        InitializeComponent()
        This.I = New This.Info()
        Size = Utilities.MatchSizeToRessolution()
        Text = Application.ProductName

        If My.Settings.Global_DatabaseDirectory.IsEmptyOrNothing Then
            My.Settings.Global_DatabaseDirectory = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.ProductName)
        End If
        IO.Directory.CreateDirectory(My.Settings.Global_DatabaseDirectory)
        Dim LocalFile = IO.Path.Combine(My.Settings.Global_DatabaseDirectory, Application.ProductName & Dialog.FileTypeCollection.GetByValue(Dialog.FileTypeValue.Sqlite).Extension)
        LocalConnection = New Connector.Connection(New Connector.ConnectionData(DatabaseType.SQLite, LocalFile))
        Fill_Profiles()
    End Sub

    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Not tscb_Server.Items.Count > 0 Then OpenSettings()
    End Sub

    ''' <summary>Lists the profiles and takes the one of Global_SelectedServer, or the defaults when there is none.</summary>
    Private Sub Fill_Profiles()
        Dim Profiles = New SettingsClientCollection(LocalConnection, Table).OrderBy(Function(q) q.Description).ToList
        Connection = If(Profiles.FirstOrDefault(Function(f) f.SettingsID = My.Settings.Global_SelectedServer), If(Profiles.FirstOrDefault, Defaults.SettingsClient))
        RemoveHandler tscb_Server.SelectedIndexChanged, AddressOf tscb_Server_SelectedIndexChanged
        tscb_Server.Items.Clear()
        tscb_Server.Items.AddRange(Profiles.ToArray)
        tscb_Server.SelectedItem = Profiles.FirstOrDefault(Function(f) f.SettingsID = Connection.SettingsID)
        AddHandler tscb_Server.SelectedIndexChanged, AddressOf tscb_Server_SelectedIndexChanged
    End Sub

    Private Sub tscb_Server_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim Selected = TryCast(tscb_Server.SelectedItem, SettingsClientItem)
        If Selected Is Nothing Then Exit Sub
        My.Settings.Global_SelectedServer = CInt(Selected.SettingsID)
        My.Settings.Save()
        Fill_Profiles()
    End Sub

    Private Sub OpenSettings()
        Using f As New frm_Settings_LocalDB(LocalConnection, Table, Connection.SettingsID)
            f.ShowDialog(Me)
            If f.RestartRequired Then
                If f.SelectedItem IsNot Nothing Then My.Settings.Global_SelectedServer = CInt(f.SelectedItem.SettingsID)
                My.Settings.Save()
                Application.Restart()
                Exit Sub
            End If
        End Using
        Fill_Profiles()
    End Sub

    Private Sub tsmi_Einstellungen_Click(sender As Object, e As EventArgs) Handles tsmi_Einstellungen.Click
        OpenSettings()
    End Sub

    Private Sub tsmi_Beenden_Click(sender As Object, e As EventArgs) Handles tsmi_Beenden.Click
        Close()
    End Sub

End Class
