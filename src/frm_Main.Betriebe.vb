''' <summary>
''' The main window's farms with their approvals, and the history: lists, filters and commands.
''' </summary>
Partial Public Class frm_Main

#Region "Betriebe und Genehmigungen"

    ''' <summary>
    ''' Betriebe and Historie are loaded by Fill_Betriebe and afterwards only filtered.
    ''' Genehmigungen is reloaded for the selected farm on every call of Show_Genehmigungen.
    ''' </summary>
    Public Property Betriebe As BetriebCollection
    Public Property Genehmigungen As GenehmigungCollection
    Public Property Historie As HistorieCollection

    ''' <summary>
    ''' This is Nothing when the grid has no current row. The approvals, the route and the
    ''' attachment commands all read it.
    ''' </summary>
    Public ReadOnly Property SelectedBetrieb As BetriebItem
        Get
            Return TryCast(dgv_Betriebe.CurrentRow?.DataBoundItem, BetriebItem)
        End Get
    End Property

    Public ReadOnly Property SelectedGenehmigung As GenehmigungItem
        Get
            Return TryCast(dgv_Genehmigungen.CurrentRow?.DataBoundItem, GenehmigungItem)
        End Get
    End Property

    Public ReadOnly Property SelectedHistorie As HistorieItem
        Get
            Return TryCast(dgv_Historie.CurrentRow?.DataBoundItem, HistorieItem)
        End Get
    End Property

    ''' <summary>Fills a filter box with the selectable options and selects the saved one, else the collection's default.</summary>
    Private Shared Sub Fill_Filter(Box As ComboBox, Items As IEnumerable, Saved As Object, [Default] As Object)
        ' ToList gives the box a fixed list, so binding works with any IEnumerable, including a
        ' lazy Selectable query.
        Box.DataSource = Items.Cast(Of Object).ToList
        Box.DisplayMember = "Name"
        Box.ValueMember = "ID"
        ' IsSelectable and ID are late-bound calls on Object, so every filter item must expose
        ' both. A saved filter is reused only if it still exists and is selectable; otherwise the
        ' default is chosen.
        Box.SelectedValue = If(Saved IsNot Nothing AndAlso Saved.IsSelectable, Saved, [Default]).ID
    End Sub

    Private Sub Fill_FilterBetriebe()
        ' Each saved filter is looked up while the arguments are evaluated, before Fill_Filter
        ' binds the box. Binding raises SelectedIndexChanged, and the handler's Show method saves
        ' the first item's ID, which would otherwise overwrite the stored choice.
        Fill_Filter(cb_FilterBetriebe, New Filters.BetriebCollection().Selectable(), Filters.BetriebCollection.GetByID(My.Settings.Global_FilterBetriebe), Filters.BetriebCollection.GetDefault)
        Fill_Filter(cb_FilterGenehmigungen, New Filters.GenehmigungCollection().Selectable(), Filters.GenehmigungCollection.GetByID(My.Settings.Global_FilterGenehmigungen), Filters.GenehmigungCollection.GetDefault)
        Fill_Filter(cb_FilterHistorie, New Filters.HistorieCollection().Selectable(), Filters.HistorieCollection.GetByID(My.Settings.Global_FilterHistorie), Filters.HistorieCollection.GetDefault)
    End Sub

    ''' <summary>Loads farms, history and the choices of their filters.</summary>
    Public Sub Fill_Betriebe()
        ' The farms and the history are loaded here once per connect. Before that, the Show
        ' methods exit early because both are Nothing.
        Betriebe = New BetriebCollection(Connection)
        Historie = New HistorieCollection(Connection)
        ' The approvals' product box gets every loaded product, not only those the product grid
        ' shows, so Fill_Mittel must run first.
        cb_MittelGenehmigungen.DataSource = Mittel.ToList
        cb_KategorieHistorie.DataSource = New HistorieKategorieCollection(Connection).ToList
        cb_KategorieHistorie.DisplayMember = "Kategorie"
        ' The approvals follow through dgv_Betriebe.SelectionChanged once the farm grid is bound.
        Show_Betriebe()
        Show_Historie()
    End Sub

    Private Shared Function Contains(Value As Object, Search As String) As Boolean
        ' This is a case-insensitive substring test that lower-cases both sides. An empty search
        ' matches any value, e.g. Contains("Hofgut", "") is True.
        Return CStr(Value).ToLower.Contains(Search.ToLower)
    End Function

    Public Sub Show_Betriebe()
        Dim Filter = TryCast(cb_FilterBetriebe.SelectedItem, Filters.BetriebItem)
        If Betriebe Is Nothing OrElse Filter Is Nothing Then Exit Sub
        ' The filter is saved as soon as it is applied, so the next start restores it in
        ' Fill_FilterBetriebe.
        My.Settings.Global_FilterBetriebe = Filter.ID
        ' Only text filters enable the search box. The yes/no filters ignore its text.
        tb_SearchBetriebe.Enabled = Filter.EnablesTextBoxFilter
        Dim s = tb_SearchBetriebe.Text
        Dim Match As Func(Of BetriebItem, Boolean)
        ' Each filter value picks one predicate. Yes/no values test a flag, text values search one
        ' field, and any value not listed searches ZusatzInfo.
        Select Case Filter.Value
            Case Filters.BetriebValue.Aktiv_Ja : Match = Function(q) q.Aktiviert
            Case Filters.BetriebValue.Aktiv_Nein : Match = Function(q) Not q.Aktiviert
            Case Filters.BetriebValue.Mitglied_Ja : Match = Function(q) q.IstMitglied
            Case Filters.BetriebValue.Mitglied_Nein : Match = Function(q) Not q.IstMitglied
            Case Filters.BetriebValue.Rundschreiben_Ja : Match = Function(q) q.fnk_Rundschreiben
            Case Filters.BetriebValue.Rundschreiben_Nein : Match = Function(q) Not q.fnk_Rundschreiben
            Case Filters.BetriebValue.Betrieb : Match = Function(q) Contains(q.Betrieb, s)
            Case Filters.BetriebValue.BdBNummer : Match = Function(q) Contains(q.BDBNummer, s)
            Case Filters.BetriebValue.Ansprechpartner : Match = Function(q) Contains(q.Ansprechpartner, s)
            Case Filters.BetriebValue.Telefon : Match = Function(q) Contains(q.Telefon, s)
            Case Filters.BetriebValue.EMail : Match = Function(q) Contains(q.EMailAdresse, s)
            Case Filters.BetriebValue.Strasse : Match = Function(q) Contains(q.Strasse, s)
            Case Filters.BetriebValue.PLZ : Match = Function(q) Contains(q.PLZ, s)
            Case Filters.BetriebValue.Ort : Match = Function(q) Contains(q.Ort, s)
            Case Else : Match = Function(q) Contains(q.ZusatzInfo, s)
        End Select
        ' A new list is bound on each call, so the grid always shows the current filter result.
        dgv_Betriebe.DataSource = Betriebe.Where(Match).ToList
    End Sub

    Public Sub Show_Genehmigungen()
        Dim Filter = TryCast(cb_FilterGenehmigungen.SelectedItem, Filters.GenehmigungItem)
        If Filter Is Nothing Then Exit Sub
        My.Settings.Global_FilterGenehmigungen = Filter.ID
        tb_SearchGenehmigungen.Enabled = Filter.EnablesTextBoxFilter
        cb_MittelGenehmigungen.Enabled = Filter.EnablesComboBoxFilter
        ' The approvals are read from the server for the selected farm on every filter change and
        ' every farm change. Without a selected farm the grid is cleared.
        Genehmigungen = SelectedBetrieb?.GetGenehmigungen(Connection)
        If Genehmigungen Is Nothing Then dgv_Genehmigungen.DataSource = Nothing : Exit Sub
        Dim s = tb_SearchGenehmigungen.Text
        Dim Product = TryCast(cb_MittelGenehmigungen.SelectedItem, Mittel)
        Dim Match As Func(Of GenehmigungItem, Boolean)
        Select Case Filter.Value
            Case Filters.GenehmigungValue.Verwendbar_Ja : Match = Function(q) q.Verwendbar
            Case Filters.GenehmigungValue.Verwendbar_Nein : Match = Function(q) Not q.Verwendbar
            Case Filters.GenehmigungValue.AdressIDBBR : Match = Function(q) Contains(q.AdressIDBBR, s)
            Case Filters.GenehmigungValue.ZusatzText : Match = Function(q) Contains(q.Zusatztext, s)
            ' With no product chosen, the product filter lets every approval through.
            Case Filters.GenehmigungValue.Mittel : Match = Function(q) Product Is Nothing OrElse q.MittelID = Product.MittelID
            ' Every value not listed here, including the default, shows all approvals of the farm.
            Case Else : Match = Function(q) True
        End Select
        dgv_Genehmigungen.DataSource = Genehmigungen.Where(Match).ToList
    End Sub

    Public Sub Show_Historie()
        Dim Filter = TryCast(cb_FilterHistorie.SelectedItem, Filters.HistorieItem)
        If Historie Is Nothing OrElse Filter Is Nothing Then Exit Sub
        ' Like the other filters, it is saved at once for the next start.
        My.Settings.Global_FilterHistorie = Filter.ID
        cb_KategorieHistorie.Enabled = Filter.EnablesComboBoxFilter
        Dim Kategorie = TryCast(cb_KategorieHistorie.SelectedItem, HistorieKategorieItem)
        Dim Match As Func(Of HistorieItem, Boolean)
        Select Case Filter.Value
            Case Filters.HistorieValue.Sichtbar_Ja : Match = Function(q) q.Sichtbar
            Case Filters.HistorieValue.Sichtbar_Nein : Match = Function(q) Not q.Sichtbar
            ' Every value besides the two visibility filters filters by category. If no category
            ' is chosen, all entries are shown.
            Case Else : Match = Function(q) Kategorie Is Nothing OrElse q.HistorieKategorieID = Kategorie.HistorieKategorieID
        End Select
        dgv_Historie.DataSource = Historie.Where(Match).ToList
    End Sub

    Private Sub Betriebe_FilterChanged(sender As Object, e As EventArgs) Handles cb_FilterBetriebe.SelectedIndexChanged, tb_SearchBetriebe.TextChanged
        Show_Betriebe()
    End Sub

    ''' <summary>
    ''' A change of the farm row also refreshes the approvals, because they are loaded per farm.
    ''' </summary>
    Private Sub Genehmigungen_FilterChanged(sender As Object, e As EventArgs) Handles dgv_Betriebe.SelectionChanged, cb_FilterGenehmigungen.SelectedIndexChanged, tb_SearchGenehmigungen.TextChanged, cb_MittelGenehmigungen.SelectedIndexChanged
        Show_Genehmigungen()
    End Sub

    Private Sub Historie_FilterChanged(sender As Object, e As EventArgs) Handles cb_FilterHistorie.SelectedIndexChanged, cb_KategorieHistorie.SelectedIndexChanged
        Show_Historie()
    End Sub

    Private Sub tc_Main_SelectedIndexChanged(sender As Object, e As EventArgs) Handles tc_Main.SelectedIndexChanged
        ' The tab's name is stored, so frm_Load can reopen the same tab at the next start.
        My.Settings.Global_LastTab = tc_Main.SelectedTab.Name
    End Sub

    ''' <summary>Selects the row of the farm.</summary>
    Public Sub SelectBetrieb(KundeID As Integer)
        For Each Row As DataGridViewRow In dgv_Betriebe.Rows
            ' The loop visits every row, so with duplicate KundeID the last match becomes current.
            ' Only rows that pass the current farm filter can be found.
            If CType(Row.DataBoundItem, BetriebItem).KundeID = KundeID Then dgv_Betriebe.CurrentCell = Row.Cells(0)
        Next
    End Sub

    ''' <summary>Copies the selected approvals to the farm chosen in frm_Copy_Genehmigungen and shows that farm.</summary>
    Private Sub tsmi_GenehmigungenKopieren_Click(sender As Object, e As EventArgs) Handles tsmi_GenehmigungenKopieren.Click
        ' The selected approval rows go to the copy; the farm it returns is then selected, and if
        ' it returns Nothing the selection stays as it is.
        Dim Target = Maintenance.Server.Copy.Genehmigungen(Connection, dgv_Genehmigungen.SelectedRows)
        If Target IsNot Nothing Then SelectBetrieb(Target.KundeID)
    End Sub

    ''' <summary>
    ''' Looks up and stores the coordinates of the selected farms; a farm without a hit keeps its
    ''' values and is named in a message at the end.
    ''' </summary>
    Private Async Sub tsmi_Koordinaten_Click(sender As Object, e As EventArgs) Handles tsmi_Koordinaten.Click
        Dim Missing As New List(Of String)
        Try
            ' The farms are collected and sorted by name before the first await, so the set stays
            ' fixed during the lookups and the missing list comes out in alphabetical order.
            For Each Betrieb In dgv_Betriebe.SelectedRows.Cast(Of DataGridViewRow).Select(Function(r) CType(r.DataBoundItem, BetriebItem)).OrderBy(Function(b) b.Betrieb).ToList
                Dim Coordinates = Await Betrieb.GetCoordinatesAsync()
                ' A position of 0/0 counts as no hit. The farm keeps its stored coordinates and is
                ' named in the final message.
                If Coordinates.Latitude = 0D AndAlso Coordinates.Longitude = 0D Then Missing.Add(Betrieb.Betrieb) : Continue For
                Betrieb.Latitude = Coordinates.Latitude
                Betrieb.Longitude = Coordinates.Longitude
                ' Each farm is stored right after its lookup. An error leaves the farms already
                ' done stored and skips the rest.
                Await Betrieb.UpdateCoordinatesAsync(Connection)
            Next
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Refresh redraws the rows, so the changed coordinates appear without rebinding the grid.
        dgv_Betriebe.Refresh()
        ' This message also follows an error, naming the farms without a hit up to that point.
        If Missing.Any Then MessageBox.Show($"Keine Koordinaten gefunden für: {String.Join(", ", Missing)}", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>Opens the route to the selected farm in the browser.</summary>
    Private Sub tsmi_Route_Click(sender As Object, e As EventArgs) Handles tsmi_Route.Click
        If SelectedBetrieb Is Nothing Then Exit Sub
        Try
            With SelectedBetrieb
                ' The start is an empty Address. The destination is built from the farm's street,
                ' postcode (as text), town and country, with an empty second field.
                Call New Routing(New Address, New Address(.Strasse, String.Empty, .PLZ.ToString, .Ort, .Land)).GetRoute()
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub tsmi_GenehmigungAnhang_Click(sender As Object, e As EventArgs) Handles tsmi_GenehmigungAnhang.Click
        SelectedGenehmigung?.GetFile(False)
    End Sub

    Private Sub tsmi_HistorieAnhang_Click(sender As Object, e As EventArgs) Handles tsmi_HistorieAnhang.Click
        ' With no farm selected, Nothing is passed as the API key.
        SelectedHistorie?.GetFile(SelectedBetrieb?.ApiKey, False)
    End Sub

    ''' <summary>Opens the treatment list of the current product with the API key of the selected farm.</summary>
    Private Sub tsmi_Behandlungsliste_Click(sender As Object, e As EventArgs) Handles tsmi_Behandlungsliste.Click
        If CurrentMittel Is Nothing Then Exit Sub
        ' The whole export table is read from the server and searched for the current product's
        ' row. If there is no row, nothing opens.
        Dim Row = MittelCollection.GetExportData(Connection).Rows.Cast(Of DataRow).FirstOrDefault(Function(r) CInt(r("MittelID")) = CurrentMittel.MittelID)
        ' Without a selected farm, an empty API key is passed instead of Nothing.
        If Row IsNot Nothing Then Call New BehandlungslisteItem(Row).GetFile(If(SelectedBetrieb?.ApiKey, String.Empty), False)
    End Sub

#End Region

End Class
