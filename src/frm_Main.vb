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
    ''' <summary>
    ''' The same table object is given to SettingsClientCollection and frm_Settings_LocalDB, so both
    ''' read the profiles through one description.
    ''' </summary>
    Public ReadOnly Property Table As New DbConnection.LocalDb.Table
    ''' <summary>The chosen profile; it is the server connection.</summary>
    Public Property Connection As SettingsClientItem

    Public Sub New()
        InitializeComponent()
        ' This.I is set before anything else, because the F1 and F2 windows read its SupportInfo.
        This.I = New This.Info()
        Size = Utilities.MatchSizeToRessolution()
        Text = Application.ProductName

        ' On first use the local database folder defaults to a subfolder named after the product
        ' in the user's application-data folder. The choice is kept in the settings.
        If My.Settings.Global_DatabaseDirectory.IsEmptyOrNothing Then
            My.Settings.Global_DatabaseDirectory = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.ProductName)
        End If
        ' CreateDirectory does nothing if the folder exists, and otherwise creates it so the
        ' SQLite file can be opened there.
        IO.Directory.CreateDirectory(My.Settings.Global_DatabaseDirectory)
        ' The file name is the product name plus the extension of the SQLite file type.
        Dim LocalFile = IO.Path.Combine(My.Settings.Global_DatabaseDirectory, Application.ProductName & Dialog.FileTypeCollection.GetByValue(Dialog.FileTypeValue.Sqlite).Extension)
        LocalConnection = New Connector.Connection(New Connector.ConnectionData(DatabaseType.SQLite, LocalFile))
        ' The profiles are read in the constructor, so Connection is set before frm_Load calls
        ' Connect.
        Fill_Profiles()
    End Sub

    Private Sub frm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The saved tab is read before the lists are filled and only applied at the end.
        Dim LastTab = My.Settings.Global_LastTab
        ' The filter boxes are filled before Connect. Their change handlers call Show methods,
        ' which exit while no data is loaded.
        Fill_FilterMittel()
        Fill_FilterBetriebe()
        Fill_Berichte()
        Connect()
        ' Only a tab that still exists is selected.
        If Not LastTab.IsEmptyOrNothing AndAlso tc_Main.TabPages.ContainsKey(LastTab) Then tc_Main.SelectedTab = tc_Main.TabPages(LastTab)
    End Sub

    ''' <summary>Opens the server connection of the chosen profile and loads the lists.</summary>
    Private Sub Connect()
        ' Connect is only evaluated for an initialized profile. Any state other than Open ends
        ' here, and then no list loads and no backup check runs.
        If Not Connection.ConnectionInitialized OrElse Connection.Connect <> ConnectionState.Open Then Exit Sub
        Try
            ' Fill_Mittel comes first, because Fill_Betriebe binds the loaded products to the
            ' approvals' product box.
            Fill_Mittel()
            Fill_Stammdaten()
            Fill_Betriebe()
        Catch ex As Exception
            ' A database without the program's tables still opens, so that its maintenance can run.
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' The backup check runs even when loading the lists failed.
        CheckBackup()
    End Sub

    ''' <summary>The support keys of the program's windows; Esc is left to the grids' edits here.</summary>
    Private Sub frm_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' F1 opens the info window and F2 the problem report, both with the support info of
        ' This.I. F12 calls RunDirect.
        Select Case e.KeyCode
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

    ''' <summary>The first start asks for a profile once: Mono raises Shown again when the settings window shows its owner.</summary>
    Private Sub frm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The handler is removed first, so the profile prompt runs at most once per process
        ' however often Shown is raised.
        RemoveHandler Shown, AddressOf frm_Shown
        ' An empty profile box means no profile is stored yet, so the settings window opens.
        If Not tscb_Server.Items.Count > 0 Then OpenSettings()
    End Sub

    ''' <summary>Lists the profiles and takes the one of Global_SelectedServer, or the defaults when there is none.</summary>
    Private Sub Fill_Profiles()
        ' The profiles are sorted by description, which is the order of the box and of the
        ' fallback below.
        Dim Profiles = New SettingsClientCollection(LocalConnection, Table).OrderBy(Function(q) q.Description).ToList
        ' The fallback runs from the saved profile to the first one to Defaults.SettingsClient.
        ' For example, a saved ID 3 with only "Büro" (ID 2) and "Zentrale" (ID 1) takes "Büro".
        Connection = If(Profiles.FirstOrDefault(Function(f) f.SettingsID = My.Settings.Global_SelectedServer), If(Profiles.FirstOrDefault, Defaults.SettingsClient))
        ' The handler is detached while the box is refilled, so setting SelectedItem does not
        ' re-enter tscb_Server_SelectedIndexChanged, which calls Fill_Profiles again.
        RemoveHandler tscb_Server.SelectedIndexChanged, AddressOf tscb_Server_SelectedIndexChanged
        tscb_Server.Items.Clear()
        tscb_Server.Items.AddRange(Profiles.ToArray)
        ' When the defaults profile was taken, no item matches and the box shows no selection.
        tscb_Server.SelectedItem = Profiles.FirstOrDefault(Function(f) f.SettingsID = Connection.SettingsID)
        AddHandler tscb_Server.SelectedIndexChanged, AddressOf tscb_Server_SelectedIndexChanged
    End Sub

    Private Sub tscb_Server_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim Selected = TryCast(tscb_Server.SelectedItem, SettingsClientItem)
        If Selected Is Nothing Then Exit Sub
        ' The choice is saved at once, so Fill_Profiles picks it up and the next start opens it
        ' too.
        My.Settings.Global_SelectedServer = CInt(Selected.SettingsID)
        My.Settings.Save()
        ' The profiles are re-read from the local database before the new choice is connected.
        Fill_Profiles()
        Connect()
    End Sub

    Private Sub OpenSettings()
        Using f As New frm_Settings_LocalDB(LocalConnection, Table, Connection.SettingsID)
            f.ShowDialog(Me)
            ' If the settings window asks for a restart, the profile picked there is saved first,
            ' so the restarted program opens with it.
            If f.RestartRequired Then
                If f.SelectedItem IsNot Nothing Then My.Settings.Global_SelectedServer = CInt(f.SelectedItem.SettingsID)
                My.Settings.Save()
                ' Exit Sub leaves the Using block, which still disposes the window, and skips the
                ' refill below.
                Application.Restart()
                Exit Sub
            End If
        End Using
        ' Without a restart, profiles may still have been changed in the window, so the list is
        ' refilled and the connection opened again.
        Fill_Profiles()
        Connect()
    End Sub

    Private Sub tsmi_Einstellungen_Click(sender As Object, e As EventArgs) Handles tsmi_Einstellungen.Click
        OpenSettings()
    End Sub

    Private Sub tsmi_Beenden_Click(sender As Object, e As EventArgs) Handles tsmi_Beenden.Click
        Close()
    End Sub

#Region "Mittel"

    ''' <summary>All products of the server; the grid shows those that pass the filter.</summary>
    Public Property Mittel As MittelCollection

    Private ReadOnly Property FilterMittel As Filters.MittelItem
        Get
            Return TryCast(cb_FilterMittel.SelectedItem, Filters.MittelItem)
        End Get
    End Property

    ''' <summary>Loads the products of the server and shows them.</summary>
    Public Sub Fill_Mittel()
        ' The shared lists are filled first, since the reports take their product data from
        ' SharedLists.LstMittel.
        SharedLists.Fill(Connection)
        ' All products are read once per load. The filters below only select from this collection.
        Mittel = New MittelCollection(Connection)
        Show_Mittel()
    End Sub

    ''' <summary>Shows the products that pass the chosen filter and search text.</summary>
    Public Sub Show_Mittel()
        If Mittel Is Nothing OrElse FilterMittel Is Nothing Then Exit Sub
        ' The search text is stored in the filter item and read back, then lower-cased once for
        ' every comparison.
        FilterMittel.SearchText = tb_SearchMittel.Text
        Dim Search = FilterMittel.SearchText.ToLower
        Dim Typ = TryCast(cb_TypMittel.SelectedItem, MittelTyp)
        Dim Filter As Func(Of Mittel, Boolean)
        Select Case FilterMittel.Value
            Case Filters.MittelValue.Verwendbar_Ja : Filter = Function(q) q.Verwendbar
            Case Filters.MittelValue.Verwendbar_Nein : Filter = Function(q) Not q.Verwendbar
            ' With no type chosen, the type filter shows all products.
            Case Filters.MittelValue.Typ : Filter = Function(q) Typ Is Nothing OrElse q.Typ.Value = Typ.Value
            ' The text filters are case-insensitive substring tests on one or two fields.
            Case Filters.MittelValue.Bezeichnung : Filter = Function(q) q.MittelBezeichnung.ToLower.Contains(Search)
            Case Filters.MittelValue.Schadorganismus : Filter = Function(q) q.Schadorganismus.ToLower.Contains(Search)
            Case Filters.MittelValue.Nebenwirkungen : Filter = Function(q) q.Nebenwirkungen.ToLower.Contains(Search)
            Case Filters.MittelValue.SchadorganismusNebenwirkungen : Filter = Function(q) q.Schadorganismus.ToLower.Contains(Search) OrElse q.Nebenwirkungen.ToLower.Contains(Search)
            Case Filters.MittelValue.Wirkstoff : Filter = Function(q) q.WirkstoffeTxt.ToLower.Contains(Search)
            ' Every value not listed here shows all products.
            Case Else : Filter = Function(q) True
        End Select
        ' A new List(Of Mittel) is bound on each call. tsmi_MittelNeu_Click relies on the
        ' DataSource having exactly that type.
        dgv_Mittel.DataSource = Mittel.Where(Filter).ToList
    End Sub

    Private Sub Fill_FilterMittel()
        ' The saved filter is read before the box is bound, because binding raises
        ' SelectedIndexChanged. Its handler writes the first item's ID to Global_FilterMittel.
        Dim Saved = Filters.MittelCollection.GetByID(My.Settings.Global_FilterMittel)
        cb_TypMittel.DataSource = MittelTyp.Items.ToList
        cb_TypMittel.DisplayMember = "Text"
        cb_FilterMittel.DataSource = New Filters.MittelCollection().Selectable().ToList
        cb_FilterMittel.DisplayMember = "Name"
        cb_FilterMittel.ValueMember = "ID"
        ' A saved filter is reused only while it exists and is selectable; otherwise the default
        ' applies.
        cb_FilterMittel.SelectedValue = If(Saved IsNot Nothing AndAlso Saved.IsSelectable, Saved, Filters.MittelCollection.GetDefault).ID
    End Sub

    Private Sub cb_FilterMittel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_FilterMittel.SelectedIndexChanged, cb_TypMittel.SelectedIndexChanged
        If FilterMittel Is Nothing Then Exit Sub
        ' Every change of filter or type is stored for the next start.
        My.Settings.Global_FilterMittel = FilterMittel.ID
        tb_SearchMittel.Enabled = FilterMittel.EnablesTextBoxFilter
        ' The search box is enabled for the text filters, and the type box for the filter that
        ' uses it.
        cb_TypMittel.Enabled = FilterMittel.EnablesComboBoxFilter
        Show_Mittel()
    End Sub

    Private Sub tb_SearchMittel_TextChanged(sender As Object, e As EventArgs) Handles tb_SearchMittel.TextChanged
        Show_Mittel()
    End Sub

    ''' <summary>The first selected product, or Nothing.</summary>
    Public ReadOnly Property SelectedMittel As Mittel
        Get
            ' Several rows can be selected; the info windows take the first.
            Return dgv_Mittel.GetSelectedMittel.FirstOrDefault
        End Get
    End Property

    ''' <summary>Selects the row of the product.</summary>
    Public Sub SelectMittel(MittelID As Integer)
        ' The selection is cleared first, so only the found product stays selected.
        dgv_Mittel.ClearSelection()
        For Each Row As DataGridViewRow In dgv_Mittel.Rows
            If CType(Row.DataBoundItem, Mittel).MittelID = MittelID Then Row.Selected = True : dgv_Mittel.CurrentCell = Row.Cells(0)
        Next
    End Sub

    Private Sub tsmi_Alternativen_Click(sender As Object, e As EventArgs) Handles tsmi_Alternativen.Click
        If SelectedMittel Is Nothing Then Exit Sub
        ' The alternatives start from the current product filter. A product picked in the window
        ' is then selected in the grid.
        Using f As New frm_Info_Mittel_Alternativen(Connection, SelectedMittel.MittelID, New MittelAlternative(FilterMittel, Nothing, Nothing), False)
            f.ShowDialog(Me)
            If f.SelectedItem IsNot Nothing Then SelectMittel(f.SelectedItem.MittelID)
        End Using
    End Sub

    Private Sub tsmi_Resistenzgruppen_Click(sender As Object, e As EventArgs) Handles tsmi_Resistenzgruppen.Click
        If SelectedMittel Is Nothing Then Exit Sub
        Using f As New frm_Info_Mittel_Resistenzgruppen(Connection, SelectedMittel.MittelID)
            f.ShowDialog(Me)
        End Using
    End Sub

    Private Sub tsmi_WirkstoffeResistenzgruppen_Click(sender As Object, e As EventArgs) Handles tsmi_WirkstoffeResistenzgruppen.Click
        If SelectedMittel Is Nothing Then Exit Sub
        Using f As New frm_Info_Mittel_Wirkstoffe_Resistenzgruppen(Connection, SelectedMittel.MittelID)
            f.ShowDialog(Me)
        End Using
    End Sub

#End Region

#Region "Mittel pflegen"

    ''' <summary>The product of the current row, saved or not.</summary>
    Public ReadOnly Property CurrentMittel As Mittel
        Get
            Return TryCast(dgv_Mittel.CurrentRow?.DataBoundItem, Mittel)
        End Get
    End Property

    ''' <summary>Adds an unsaved product to the list; Speichern stores it.</summary>
    Private Sub tsmi_MittelNeu_Click(sender As Object, e As EventArgs) Handles tsmi_MittelNeu.Click
        ' The new product joins only the displayed list, not the Mittel collection. A later
        ' Show_Mittel rebuilds the grid from Mittel.
        Dim Lst = CType(dgv_Mittel.DataSource, List(Of Mittel))
        Lst.Add(New Mittel With {.MittelBezeichnung = "Neues Mittel", .Verwendbar = True})
        ' A copy of the list is bound, so the grid rebinds and shows the added row.
        dgv_Mittel.DataSource = Lst.ToList
        ' The new row is last, and making it current lets Speichern find it as CurrentMittel.
        dgv_Mittel.CurrentCell = dgv_Mittel.Rows(dgv_Mittel.Rows.Count - 1).Cells(0)
    End Sub

    Private Async Sub tsmi_MittelKopieren_Click(sender As Object, e As EventArgs) Handles tsmi_MittelKopieren.Click
        If CurrentMittel Is Nothing Then Exit Sub
        ' When CopyAsync returns Nothing, the grid is refreshed but no row is selected.
        Dim Copy = Await Mittel.CopyAsync(CurrentMittel)
        Show_Mittel()
        If Copy IsNot Nothing Then SelectMittel(Copy.MittelID)
    End Sub

    ''' <summary>Stores the current product: a new one is added, a known one updated.</summary>
    Private Async Sub tsmi_MittelSpeichern_Click(sender As Object, e As EventArgs) Handles tsmi_MittelSpeichern.Click
        If CurrentMittel Is Nothing Then Exit Sub
        ' EndEdit commits the cell being edited, so the save sees the last typed value.
        dgv_Mittel.EndEdit()
        ' A MittelID above 0 marks a stored product and is updated. A product with 0 or less is
        ' added.
        Dim Saved = If(CurrentMittel.MittelID > 0, Await Mittel.UpdateAsync(CurrentMittel), Await Mittel.AddAsync(CurrentMittel))
        Show_Mittel()
        ' The grid is rebuilt from Mittel and the saved product reselected by its ID.
        If Saved IsNot Nothing Then SelectMittel(Saved.MittelID)
    End Sub

    Private Async Sub tsmi_MittelVerwendbar_Click(sender As Object, e As EventArgs) Handles tsmi_MittelVerwendbar.Click
        If CurrentMittel Is Nothing Then Exit Sub
        ' The flag is toggled on the item itself and then stored with UpdateVerwendbarAsync.
        CurrentMittel.Verwendbar = Not CurrentMittel.Verwendbar
        Await Mittel.UpdateVerwendbarAsync(CurrentMittel)
        Show_Mittel()
    End Sub

    Private Async Sub tsmi_MittelLoeschen_Click(sender As Object, e As EventArgs) Handles tsmi_MittelLoeschen.Click
        If CurrentMittel Is Nothing Then Exit Sub
        If MessageBox.Show($"Mittel {CurrentMittel.MittelBezeichnung} wirklich löschen?", Application.ProductName, MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
        ' Only a successful delete refreshes the grid. Otherwise an error message appears and the
        ' list stays as it is.
        If Await Mittel.DeleteAsync(CurrentMittel) Then Show_Mittel() Else MessageBox.Show("Das Mittel wurde nicht gelöscht.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    Private Sub tsmi_BehandlungslisteEntfernen_Click(sender As Object, e As EventArgs) Handles tsmi_BehandlungslisteEntfernen.Click
        If CurrentMittel Is Nothing Then Exit Sub
        Maintenance.Server.Database.RemoveBehandlungsliste(Connection, CurrentMittel.MittelID)
        ' The collection is reloaded after the server change, so the grid shows the product
        ' without its treatment list.
        Mittel.Reload()
        Show_Mittel()
    End Sub

    ''' <summary>Imports the data of the federal PSM API and shows what each merge did.</summary>
    Private Async Sub tsmi_ImportPsm_Click(sender As Object, e As EventArgs) Handles tsmi_ImportPsm.Click
        Try
            ' After the import all products are loaded again. The import's report lines then
            ' appear one per line.
            Dim Report = Await New Api.PSM.ImportAgent(Connection).ImportAsync()
            Fill_Mittel()
            MessageBox.Show(String.Join(vbCrLf, Report), tsmi_ImportPsm.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            MessageBox.Show(ex.Message, tsmi_ImportPsm.Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' An empty DataError handler keeps the grid from showing its default error dialog for values
    ''' it cannot display or parse.
    ''' </summary>
    Private Sub dgv_DataError(sender As Object, e As DataGridViewDataErrorEventArgs) Handles dgv_Mittel.DataError
    End Sub

#End Region

#Region "Stammdaten"

    ''' <summary>The master-data lists: name, how to load them and their filter options.</summary>
    Private ReadOnly Property Stammdaten As List(Of (Name As String, Load As Func(Of IEnumerable), Filter As IEnumerable))
        Get
            ' Each read builds a new list with new filter collections, while the loaders run only
            ' when invoked. The order fixes the index that cb_Stammdaten maps back to.
            Return New List(Of (String, Func(Of IEnumerable), IEnumerable)) From {
                ("Wirkstoffe", Function() New WirkstoffCollection(Connection), New Filters.WirkstoffCollection().Selectable()),
                ("Kennzeichnungen", Function() New KennzeichnungCollection(Connection), New Filters.KennzeichnungCollection().Selectable()),
                ("Schutzausrüstung", Function() New SchutzausruestungCollection(Connection), New Filters.SchutzausruestungCollection().Selectable()),
                ("Wiederbetretungsfristen", Function() New WiederbetretungsfristCollection(Connection), New Filters.FristCollection().Selectable()),
                ("Resistenzgruppen", Function() New ResistenzgruppeCollection(Connection), New Filters.ResistenzgruppeCollection().Selectable()),
                ("Historie-Kategorien", Function() New HistorieKategorieCollection(Connection), New Filters.HistorieKategorieCollection().Selectable()),
                ("Mittel / Wirkstoffe", Function() New WirkstoffMappingCollection(Connection), New Filters.WirkstoffCollection().Selectable()),
                ("Mittel / Kennzeichnungen", Function() New KennzeichnungMappingCollection(Connection), New Filters.KennzeichnungCollection().Selectable()),
                ("Mittel / Schutzausrüstung", Function() New SchutzausruestungMappingCollection(Connection), New Filters.SchutzausruestungCollection().Selectable()),
                ("Mittel / Wiederbetretungsfristen", Function() New WiederbetretungsfristMappingCollection(Connection), New Filters.FristCollection().Selectable()),
                ("Mittel / Resistenzgruppen", Function() New ResistenzgruppeMappingCollection(Connection), New Filters.ResistenzgruppeCollection().Selectable()),
                ("Wirkstoffe / Auflagen", Function() New AuflageMappingCollection(Connection), New Filters.AuflageCollection().Selectable())}
        End Get
    End Property

    ''' <summary>
    ''' These are the rows of the chosen master-data list as loaded; filtering never reloads them.
    ''' </summary>
    Private StammdatenItems As IEnumerable

    Private Sub Fill_Stammdaten()
        ' Only the names are bound. The selected index leads back to the loader and filters of the
        ' same entry.
        cb_Stammdaten.DataSource = Stammdaten.Select(Function(q) q.Name).ToList
    End Sub

    Private Sub cb_Stammdaten_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_Stammdaten.SelectedIndexChanged
        ' Nothing is loaded before a profile is initialized, even though binding the names raises
        ' this event.
        If cb_Stammdaten.SelectedIndex < 0 OrElse Not Connection.ConnectionInitialized Then Exit Sub
        Dim List = Stammdaten(cb_Stammdaten.SelectedIndex)
        ' The loader runs on every choice, so each choice reads the list fresh from the server.
        StammdatenItems = List.Load()
        ' Binding the filter options raises their change event, which already runs
        ' Show_Stammdaten.
        cb_FilterStammdaten.DataSource = List.Filter.Cast(Of Object).ToList
        cb_FilterStammdaten.DisplayMember = "Name"
        Show_Stammdaten()
    End Sub

    Private Sub Filter_Stammdaten_Changed(sender As Object, e As EventArgs) Handles cb_FilterStammdaten.SelectedIndexChanged, tb_SearchStammdaten.TextChanged
        Show_Stammdaten()
    End Sub

    ''' <summary>
    ''' Shows the rows whose field of the chosen filter (the property of the filter value's name, or
    ''' with "Text" appended) contains the search text.
    ''' </summary>
    Private Sub Show_Stammdaten()
        If StammdatenItems Is Nothing Then Exit Sub
        Dim FilterItem = cb_FilterStammdaten.SelectedItem
        Dim Search = tb_SearchStammdaten.Text.ToLower
        ' With no filter or an empty search, every row is shown.
        If FilterItem Is Nothing OrElse Search.Length = 0 Then dgv_Stammdaten.DataSource = StammdatenItems.Cast(Of Object).ToList : Exit Sub
        ' The name of the filter value is the property to search. For example, a value Wirkstoff
        ' searches the property Wirkstoff, else WirkstoffText.
        Dim Field As String = FilterItem.Value.ToString
        Dim Matches As Func(Of Object, Boolean) = Function(q)
                                                      ' The property is looked up per row, so lists of
                                                      ' different item types work with one code path.
                                                      Dim Prop = If(q.GetType.GetProperty(Field), q.GetType.GetProperty(Field & "Text"))
                                                      ' A row with neither property never matches.
                                                      Return Prop IsNot Nothing AndAlso CStr(Prop.GetValue(q)).ToLower.Contains(Search)
                                                  End Function
        Dim Substances = TryCast(StammdatenItems, WirkstoffCollection)
        ' A substance list filters through its own Filter method, and any other list through LINQ
        ' Where, with the same predicate.
        dgv_Stammdaten.DataSource = If(Substances IsNot Nothing, Substances.Filter(Function(q) Matches(q)).Cast(Of Object).ToList, StammdatenItems.Cast(Of Object).Where(Matches).ToList)
    End Sub

#End Region

End Class
