''' <summary>Product maintenance from the main window, and the master-data lists.</summary>
Public Class MaintenanceTests
    Implements IDisposable

    ''' <summary>
    ''' Exercises the product commands of the main window and its master-data lists against a seeded
    ''' test database, with a new window for each test. The constructor sets the product filter
    ''' before the window starts, so every test begins from the same list. Count queries the product
    ''' table directly, so each command is judged by what it wrote to the database rather than by
    ''' what the window shows. Command clicks a menu item and then waits for the list to be rebuilt,
    ''' which tells the test that an asynchronous command has finished.
    ''' </summary>
    Private ReadOnly Main As frm_Main

    Public Sub New()
        Thebe.My.MySettings.Default.Global_FilterMittel = CInt(Filters.MittelValue.Bezeichnung)
        Main = Ui.StartWith(Db.Seed())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Dispose()
    End Sub

    Private Function Count(Where As String) As Long
        ' Where is placed into the SQL unquoted, so callers pass a complete condition with literal
        ' values.
        Return CLng(Db.Exec($"SELECT COUNT(*) FROM tbl_global_pflanzenschutzmittel WHERE {Where}"))
    End Function

    ''' <summary>Runs a product command and waits until the list has been reloaded after it.</summary>
    Private Sub Command(Item As ToolStripMenuItem)
        ' Keeps the first item object; the wait below ends once the list's first entry is a
        ' different object, or the list is empty.
        Dim Before = Main.Mittel.First
        Item.PerformClick()
        ' The result of WaitFor is ignored here, because each assertion that follows does its own
        ' waiting.
        Ui.WaitFor(Function() Main.Mittel.FirstOrDefault IsNot Before)
    End Sub

    <Fact>
    Public Sub ProductCommandsChangeTheDatabase()
        Main.SelectMittel(1)
        Command(Main.tsmi_MittelKopieren)
        ' The assertion fixes what the copy takes over (the dosage) and what it leaves empty, as
        ' well as its name and its Tmp type.
        Assert.True(Ui.WaitFor(Function() Count("MittelBezeichnung='Alpha_KOPIERT' AND Typ='Tmp' AND Zulassungsnummer IS NULL AND Kennzeichnung IS NULL AND Dosierung=1.5") = 1))

        Main.SelectMittel(2)
        Main.CurrentMittel.Bemerkung = "geändert"
        Command(Main.tsmi_MittelSpeichern)
        ' Besides the edited remark, the saved row is expected to carry the substance and re-entry
        ' texts of product 2's mappings.
        Assert.True(Ui.WaitFor(Function() Count("MittelID=2 AND Bemerkung='geändert' AND Wirkstoff='Captan (800 g/kg), Folpet (100 g/kg)' AND WiederbetretungsFristen='SF245: 24 Stunden'") = 1))

        Main.SelectMittel(3)
        Command(Main.tsmi_MittelVerwendbar)
        Assert.True(Ui.WaitFor(Function() Count("MittelID=3 AND Verwendbar=0") = 1))

        Main.SelectMittel(1)
        Main.tsmi_BehandlungslisteEntfernen.PerformClick()
        ' Checked without waiting, so this command has to have written to the database by the time
        ' PerformClick returns.
        Assert.Equal(1L, Count("MittelID=1 AND Behandlungsliste=''"))

        Main.SelectMittel(4)
        ' The confirmation window is answered Yes. The wait stays inside Run so the window is
        ' closed while the delete runs.
        Ui.Run(Sub()
                   Main.tsmi_MittelLoeschen.PerformClick()
                   Ui.WaitFor(Function() Not Main.Mittel.Any(Function(q) q.MittelID = 4))
               End Sub, DialogResult.Yes)
        Assert.Equal(0L, Count("MittelID=4"))
        Assert.DoesNotContain(Main.Mittel, Function(q) q.MittelID = 4)
    End Sub

    <Fact>
    Public Sub NewProductIsRefusedByDeleteUntilItIsSaved()
        Main.tsmi_MittelNeu.PerformClick()
        ' ID 0 marks a product that is not yet in the database.
        Assert.Equal(0, Main.CurrentMittel.MittelID)
        Dim Texts = Ui.Run(Sub()
                               Main.tsmi_MittelLoeschen.PerformClick()
                               ' Two windows are expected: the confirmation, answered Yes, and
                               ' then the notice that nothing was deleted, answered OK.
                               Ui.WaitFor(Function() Ui.Seen.Count = 2)
                           End Sub, DialogResult.Yes, DialogResult.OK)
        Assert.Equal("Das Mittel wurde nicht gelöscht.", Texts.Last)
        Main.CurrentMittel.MittelBezeichnung = "Epsilon"
        Main.tsmi_MittelSpeichern.PerformClick()
        Assert.True(Ui.WaitFor(Function() Count("MittelBezeichnung='Epsilon' AND Verwendbar=1") = 1))
        ' After saving, the new product is selected, and its ID is above those of the four seeded
        ' products.
        Assert.True(Ui.WaitFor(Function() Main.SelectedMittel?.MittelID > 4))
    End Sub

    <Fact>
    Public Sub MasterDataListsShowTheirRowsAndFilterThem()
        Main.cb_Stammdaten.SelectedItem = "Wirkstoffe"
        Assert.Equal(3, Main.dgv_Stammdaten.Rows.Count)
        ' The filter entry is found by its value rather than its position; q.Value is resolved
        ' late-bound on each item.
        Main.cb_FilterStammdaten.SelectedIndex = Main.cb_FilterStammdaten.Items.Cast(Of Object).ToList.FindIndex(Function(q) q.Value = Filters.WirkstoffValue.CASNumber)
        Main.tb_SearchStammdaten.Text = "133-06"
        Assert.Equal("Captan", Main.dgv_Stammdaten.Rows.Cast(Of DataGridViewRow).Single.Cells("Wirkstoff").Value)

        Main.tb_SearchStammdaten.Text = "ohne"
        Main.cb_Stammdaten.SelectedItem = "Schutzausrüstung"
        Main.cb_FilterStammdaten.SelectedIndex = Main.cb_FilterStammdaten.Items.Cast(Of Object).ToList.FindIndex(Function(q) q.Value = Filters.SchutzausruestungValue.KodeID)
        ' The lower-case sb0 is expected to find exactly the one equipment row.
        Main.tb_SearchStammdaten.Text = "sb0"
        Assert.Equal("Handschuhe", Main.dgv_Stammdaten.Rows.Cast(Of DataGridViewRow).Single.Cells("Schutzausruestung").Value)

        For Each List In {("Kennzeichnungen", 2), ("Wiederbetretungsfristen", 1), ("Resistenzgruppen", 2), ("Historie-Kategorien", 0), ("Mittel / Wirkstoffe", 4),
                          ("Mittel / Kennzeichnungen", 2), ("Mittel / Schutzausrüstung", 1), ("Mittel / Wiederbetretungsfristen", 1), ("Mittel / Resistenzgruppen", 4), ("Wirkstoffe / Auflagen", 1)}
            ' The search is emptied before each switch, so every count covers the whole list.
            Main.tb_SearchStammdaten.Text = ""
            Main.cb_Stammdaten.SelectedItem = List.Item1
            ' Pairing the list name with the count makes a failed assertion show which list was
            ' wrong.
            Assert.Equal((List.Item1, List.Item2), (List.Item1, Main.dgv_Stammdaten.Rows.Count))
        Next
        Dim Equipment As New SchutzausruestungMappingCollection(Main.Connection, 2)
        Equipment.Reload()
        ' Product 2 is expected to have no equipment mappings.
        Assert.Empty(Equipment)
    End Sub

End Class
