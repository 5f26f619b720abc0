''' <summary>Farms, approvals and history; copying approvals; coordinates; attachments.</summary>
Public Class FarmTests
    Implements IDisposable

    Private Main As frm_Main
    ''' <summary>
    ''' This shared initializer runs once for the class, and the server is never stopped. It answers
    ''' the geocoder and API requests that the constructor sends to port 18090.
    ''' </summary>
    Private Shared ReadOnly Server As StandIn.Server = StartServer()

    Private Shared Function StartServer() As StandIn.Server
        Dim s As New StandIn.Server(18090, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
        s.Start()
        Return s
    End Function

    Public Sub New()
        ' The filters are set to fixed values before each test, because the tests change them and
        ' the program stores each choice in the settings.
        Thebe.My.MySettings.Default.Global_FilterBetriebe = CInt(Filters.BetriebValue.Betrieb)
        Thebe.My.MySettings.Default.Global_FilterGenehmigungen = CInt(Filters.GenehmigungValue.Mittel)
        Thebe.My.MySettings.Default.Global_FilterHistorie = CInt(Filters.HistorieValue.Kategorie)
        Thebe.My.MySettings.Default("Geocoder_Url") = "http://127.0.0.1:18090/search"
        Atlas.Quartier.ApiUrlGenerator.BaseAddress = "http://127.0.0.1:18090/"
        Db.Seed()
        Db.Exec(IO.File.ReadAllText(Db.RepoFile("tests", "data", "Farms.sql")))
    End Sub

    ''' <summary>
    ''' Start is kept out of the constructor so a test can change the database before the program
    ''' starts, as the invalid-name test does.
    ''' </summary>
    Private Sub Start()
        Main = Ui.StartWith(Db.Profile())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main?.Dispose()
    End Sub

    ''' <summary>
    ''' The helper returns one column's cell values as strings in the grid's row order, so
    ''' assertions also check the sorting.
    ''' </summary>
    Private Shared Function Names(Grid As DataGridView, Column As String) As String()
        Return Grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells(Column).Value)).ToArray
    End Function

    <Fact>
    Public Sub FarmsApprovalsAndHistoryAreListedAndFiltered()
        Start()
        Assert.Equal({"Baumschule Beispiel", "Gärtnerei Muster", "Hof ohne Straße"}, Names(Main.dgv_Betriebe, "Betrieb"))
        ' The search ignores case: "muster" finds "Gärtnerei Muster".
        Main.tb_SearchBetriebe.Text = "muster"
        Assert.Equal({"Gärtnerei Muster"}, Names(Main.dgv_Betriebe, "Betrieb"))
        Main.cb_MittelGenehmigungen.SelectedItem = Main.Mittel.Single(Function(q) q.MittelBezeichnung = "Beta")
        Assert.Equal({"Zweite"}, Names(Main.dgv_Genehmigungen, "Zusatztext"))
        Main.cb_FilterGenehmigungen.SelectedItem = Main.cb_FilterGenehmigungen.Items.Cast(Of Filters.GenehmigungItem).Single(Function(q) q.Value = Filters.GenehmigungValue.Verwendbar_Nein)
        Assert.Equal({"Alt"}, Names(Main.dgv_Genehmigungen, "Zusatztext"))
        ' The chosen approval filter is written to the settings at once.
        Assert.Equal(CInt(Filters.GenehmigungValue.Verwendbar_Nein), Thebe.My.MySettings.Default.Global_FilterGenehmigungen)

        Main.cb_FilterBetriebe.SelectedItem = Main.cb_FilterBetriebe.Items.Cast(Of Filters.BetriebItem).Single(Function(q) q.Value = Filters.BetriebValue.Aktiv_Nein)
        Assert.Equal({"Hof ohne Straße"}, Names(Main.dgv_Betriebe, "Betrieb"))
        ' With only the inactive farm listed, the approval grid has no rows.
        Assert.Empty(Main.dgv_Genehmigungen.Rows)

        Main.cb_KategorieHistorie.SelectedItem = Main.cb_KategorieHistorie.Items.Cast(Of HistorieKategorieItem).Single(Function(q) q.Kategorie = "Info")
        Assert.Equal({"Intern"}, Names(Main.dgv_Historie, "Beschreibung"))
        Main.cb_FilterHistorie.SelectedItem = Main.cb_FilterHistorie.Items.Cast(Of Filters.HistorieItem).Single(Function(q) q.Value = Filters.HistorieValue.Sichtbar_Ja)
        Assert.Equal({"Neue Version"}, Names(Main.dgv_Historie, "Beschreibung"))

        Main.tc_Main.SelectedTab = Main.tp_Historie
        Assert.Equal("tp_Historie", Thebe.My.MySettings.Default.Global_LastTab)
    End Sub

    <Fact>
    Public Sub FarmNameWithInvalidCharactersIsReported()
        Db.Exec("UPDATE tbl_global_kunden SET Betrieb='Hof <Süd>' WHERE KundeID=3")
        Dim Texts = Ui.Run(AddressOf Start)
        ' The name check ends its message with the matched character, here "<" from "Hof <Süd>".
        Assert.Contains(Texts, Function(t) t.StartsWith("Achtung, der Betriebsname enthält ungültige Zeichen!") AndAlso t.EndsWith("Match: <"))
    End Sub

    <Fact>
    Public Sub ApprovalsAreCopiedToAnotherFarmExceptItsProducts()
        Start()
        Main.SelectBetrieb(1)
        Main.cb_FilterGenehmigungen.SelectedItem = Main.cb_FilterGenehmigungen.Items.Cast(Of Filters.GenehmigungItem).Single(Function(q) q.Value = Filters.GenehmigungValue.Verwendbar_Ja)
        Main.dgv_Genehmigungen.SelectAll()
        Assert.Equal({"Erste", "Zweite"}, Names(Main.dgv_Genehmigungen, "Zusatztext"))
        Ui.Run(Sub() Main.tsmi_GenehmigungenKopieren.PerformClick(),
               Sub(f)
                   Dim Copy = CType(f, frm_Copy_Genehmigungen)
                   ' This picks the target farm by name in the copy dialog and copies to it.
                   ' Afterwards the main window shows that farm, KundeID 2, whose approvals cover
                   ' products 1 and 2.
                   Copy.dgv_Betriebe.CurrentCell = Copy.dgv_Betriebe.Rows.Cast(Of DataGridViewRow).Single(Function(r) CStr(r.Cells("Betrieb").Value) = "Baumschule Beispiel").Cells(0)
                   Copy.btn_Copy.PerformClick()
               End Sub)
        Assert.Equal(2, Main.SelectedBetrieb.KundeID)
        Assert.Equal({1, 2}, Main.SelectedBetrieb.GetGenehmigungen(Main.Connection).Select(Function(q) q.MittelID).OrderBy(Function(q) q).ToArray)
        ' The count covers all farms: the table must hold five approvals after the copy.
        Assert.Equal(5L, CLng(Db.Exec("SELECT COUNT(*) FROM tbl_global_genehmigungen")))
    End Sub

    <Fact>
    Public Sub CoordinatesComeFromTheGeocoderAndAreSaved()
        Start()
        Main.cb_FilterBetriebe.SelectedItem = Main.cb_FilterBetriebe.Items.Cast(Of Filters.BetriebItem).Single(Function(q) q.Value = Filters.BetriebValue.Betrieb)
        Main.dgv_Betriebe.SelectAll()
        Dim Texts = Ui.Run(Sub()
                               Main.tsmi_Koordinaten.PerformClick()
                               ' All three farms are selected. The wait ends once two farms have a
                               ' nonzero latitude and exactly one message has been seen.
                               Ui.WaitFor(Function() CLng(Db.Exec("SELECT COUNT(*) FROM tbl_global_kunden WHERE Latitude<>0")) = 2 AndAlso Ui.Seen.Count = 1)
                           End Sub)
        Assert.Equal({"Keine Koordinaten gefunden für: Hof ohne Straße"}, Texts)
        Assert.Equal("48.13710000|11.57540000", CStr(Db.Exec("SELECT CONCAT(Latitude, '|', Longitude) FROM tbl_global_kunden WHERE KundeID=1")))
        Assert.Equal("50.93750000|6.96030000", CStr(Db.Exec("SELECT CONCAT(Latitude, '|', Longitude) FROM tbl_global_kunden WHERE KundeID=2")))
        Assert.Equal("0.00000000|0.00000000", CStr(Db.Exec("SELECT CONCAT(Latitude, '|', Longitude) FROM tbl_global_kunden WHERE KundeID=3")))
    End Sub

    <Fact>
    Public Sub AttachmentsDownloadAndAnUnknownKeyIsReported()
        Start()
        Dim File = New IO.FileInfo(IO.Path.Combine(IO.Path.GetTempPath, "1.pdf"))
        ' Deleting the file first means the read below proves a fresh download.
        File.Delete()
        Main.SelectBetrieb(1)
        Ui.Run(Sub() Main.tsmi_GenehmigungAnhang.PerformClick())
        Assert.Contains("Genehmigung 1 für Betrieb Muster", IO.File.ReadAllText(File.FullName))

        Main.SelectBetrieb(2)
        Dim Texts = Ui.Run(Sub() Main.tsmi_GenehmigungAnhang.PerformClick())
        Assert.Equal({"Fehler beim Laden der Datei: " & vbCrLf & vbCrLf & "Ungültiger Api Key"}, Texts)

        Main.SelectBetrieb(1)
        Main.SelectMittel(2)
        ' Product 2 has no treatment list for farm 1, so a message is shown instead. Product 1's
        ' list is saved as alpha.pdf in the temp folder.
        Assert.Equal({"Es wurde keine Behandlungsliste gefunden."}, Ui.Run(Sub() Main.tsmi_Behandlungsliste.PerformClick()))
        Main.SelectMittel(1)
        Ui.Run(Sub() Main.tsmi_Behandlungsliste.PerformClick())
        Assert.Contains("Behandlungsliste Alpha", IO.File.ReadAllText(IO.Path.Combine(IO.Path.GetTempPath, "alpha.pdf")))
    End Sub

End Class
