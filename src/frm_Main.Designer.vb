<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm_Main
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        ms_Main = New MenuStrip() With {.Name = "ms_Main"}
        tsmi_Datei = New ToolStripMenuItem("Datei")
        tsmi_Einstellungen = New ToolStripMenuItem("Einstellungen")
        tsmi_Beenden = New ToolStripMenuItem("Beenden")
        tscb_Server = New ToolStripComboBox("tscb_Server") With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 250, .ToolTipText = "Verbindung"}
        tsmi_Mittel = New ToolStripMenuItem("Mittel")
        tsmi_Alternativen = New ToolStripMenuItem("Alternativen")
        tsmi_Resistenzgruppen = New ToolStripMenuItem("Mittel der gleichen Resistenzgruppe")
        tsmi_WirkstoffeResistenzgruppen = New ToolStripMenuItem("Wirkstoffe und Resistenzgruppen")
        tsmi_Datensicherung = New ToolStripMenuItem("Datensicherung")
        tsmi_SicherungErstellen = New ToolStripMenuItem("Sicherung erstellen")
        tsmi_SicherungenAnzeigen = New ToolStripMenuItem("Sicherungen anzeigen")
        tsmi_LetzteSicherung = New ToolStripMenuItem("Letzte Sicherung")
        tsmi_Datensicherung.DropDownItems.AddRange({tsmi_SicherungErstellen, tsmi_SicherungenAnzeigen, tsmi_LetzteSicherung})
        tsmi_Wartung = New ToolStripMenuItem("Wartung")
        tsmi_TabellenKorrigieren = New ToolStripMenuItem("Tabellen korrigieren")
        tsmi_TabellenSql = New ToolStripMenuItem("Tabellen korrigieren (SQL anzeigen)")
        tsmi_WerteKorrigieren = New ToolStripMenuItem("Werte korrigieren")
        tsmi_AuflagenAnlegen = New ToolStripMenuItem("Tabelle tbl_Auflagen anlegen")
        tsmi_Wartung.DropDownItems.AddRange({tsmi_TabellenKorrigieren, tsmi_TabellenSql, tsmi_WerteKorrigieren, tsmi_AuflagenAnlegen})
        tsmi_Datei.DropDownItems.AddRange({tsmi_Einstellungen, tsmi_Datensicherung, tsmi_Wartung, New ToolStripSeparator, tsmi_Beenden})
        tsmi_MittelNeu = New ToolStripMenuItem("Neu")
        tsmi_MittelKopieren = New ToolStripMenuItem("Kopieren")
        tsmi_MittelSpeichern = New ToolStripMenuItem("Speichern")
        tsmi_MittelVerwendbar = New ToolStripMenuItem("Verwendbar umschalten")
        tsmi_MittelLoeschen = New ToolStripMenuItem("Löschen")
        tsmi_BehandlungslisteEntfernen = New ToolStripMenuItem("Behandlungsliste entfernen")
        tsmi_Behandlungsliste = New ToolStripMenuItem("Behandlungsliste öffnen")
        tsmi_Mittel.DropDownItems.AddRange({tsmi_Alternativen, tsmi_Resistenzgruppen, tsmi_WirkstoffeResistenzgruppen, tsmi_Behandlungsliste, New ToolStripSeparator,
                                           tsmi_MittelNeu, tsmi_MittelKopieren, tsmi_MittelSpeichern, tsmi_MittelVerwendbar, tsmi_MittelLoeschen, tsmi_BehandlungslisteEntfernen})
        tsmi_Betriebe = New ToolStripMenuItem("Betriebe")
        tsmi_GenehmigungenKopieren = New ToolStripMenuItem("Genehmigungen kopieren")
        tsmi_Koordinaten = New ToolStripMenuItem("Koordinaten ermitteln")
        tsmi_Route = New ToolStripMenuItem("Route")
        tsmi_GenehmigungAnhang = New ToolStripMenuItem("Anhang der Genehmigung öffnen")
        tsmi_HistorieAnhang = New ToolStripMenuItem("Anhang der Historie öffnen")
        tsmi_Betriebe.DropDownItems.AddRange({tsmi_GenehmigungenKopieren, tsmi_Koordinaten, tsmi_Route, tsmi_GenehmigungAnhang, tsmi_HistorieAnhang})
        tsmi_Dateiserver = New ToolStripMenuItem("Dateiserver")
        tsmi_ExportServer = New ToolStripMenuItem("Export Dokumentenserver")
        tsmi_ExportWebsite = New ToolStripMenuItem("Export Webseite")
        tsmi_ExportBetriebe = New ToolStripMenuItem("Export Server der Betriebe")
        tsmi_OrdnerServer = New ToolStripMenuItem("Ordner des Dokumentenservers")
        tsmi_OrdnerWebsite = New ToolStripMenuItem("Ordner der Webseite")
        tsmi_WebsiteBackup = New ToolStripMenuItem("Webseite sichern")
        tsmi_Dateiserver.DropDownItems.AddRange({tsmi_ExportServer, tsmi_ExportWebsite, tsmi_ExportBetriebe, New ToolStripSeparator, tsmi_OrdnerServer, tsmi_OrdnerWebsite, tsmi_WebsiteBackup})
        tsmi_ImportPsm = New ToolStripMenuItem("Import PSM-API")
        tsmi_Mittel.DropDownItems.AddRange({New ToolStripSeparator, tsmi_ImportPsm})
        tsmi_Berichte = New ToolStripMenuItem("Berichte")
        tsmi_NurAusgewaehlte = New ToolStripMenuItem("Nur ausgewählte Mittel") With {.CheckOnClick = True}
        tsmi_Berichte.DropDownItems.AddRange({tsmi_NurAusgewaehlte, New ToolStripSeparator})
        tsmi_Excel = New ToolStripMenuItem("Excel")
        tsmi_ExcelWirkstoffe = New ToolStripMenuItem("Wirkstoffe mit CAS-Nummern")
        tsmi_ExcelCasAbgleich = New ToolStripMenuItem("CAS-Abgleich mit der PSM-API")
        tsmi_CasNummer = New ToolStripMenuItem("CAS-Nummer des Wirkstoffs speichern")
        tsmi_Excel.DropDownItems.AddRange({tsmi_ExcelWirkstoffe, tsmi_ExcelCasAbgleich, tsmi_CasNummer})
        ms_Main.Items.AddRange({tsmi_Datei, tsmi_Mittel, tsmi_Betriebe, tsmi_Dateiserver, tsmi_Berichte, tsmi_Excel, tscb_Server})

        tc_Main = New TabControl With {.Name = "tc_Main", .Dock = DockStyle.Fill}
        tp_Mittel = New TabPage("Mittel") With {.Name = "tp_Mittel"}
        cb_FilterMittel = New ComboBox With {.Name = "cb_FilterMittel", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(6, 6), .Width = 180}
        tb_SearchMittel = New TextBox With {.Name = "tb_SearchMittel", .Location = New Point(192, 6), .Width = 250}
        cb_TypMittel = New ComboBox With {.Name = "cb_TypMittel", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(448, 6), .Width = 150}
        pnl_FilterMittel = New Panel With {.Name = "pnl_FilterMittel", .Dock = DockStyle.Top, .Height = 34}
        dgv_Mittel = New DataGridView With {.Name = "dgv_Mittel", .Dock = DockStyle.Fill,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False}
        pnl_FilterMittel.Controls.AddRange({cb_FilterMittel, tb_SearchMittel, cb_TypMittel})
        tp_Mittel.Controls.AddRange({dgv_Mittel, pnl_FilterMittel})
        tc_Main.TabPages.Add(tp_Mittel)

        tp_Stammdaten = New TabPage("Stammdaten") With {.Name = "tp_Stammdaten"}
        pnl_FilterStammdaten = New Panel With {.Name = "pnl_FilterStammdaten", .Dock = DockStyle.Top, .Height = 34}
        cb_Stammdaten = New ComboBox With {.Name = "cb_Stammdaten", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(6, 6), .Width = 220}
        cb_FilterStammdaten = New ComboBox With {.Name = "cb_FilterStammdaten", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(232, 6), .Width = 160}
        tb_SearchStammdaten = New TextBox With {.Name = "tb_SearchStammdaten", .Location = New Point(398, 6), .Width = 250}
        dgv_Stammdaten = New DataGridView With {.Name = "dgv_Stammdaten", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False}
        pnl_FilterStammdaten.Controls.AddRange({cb_Stammdaten, cb_FilterStammdaten, tb_SearchStammdaten})
        tp_Stammdaten.Controls.AddRange({dgv_Stammdaten, pnl_FilterStammdaten})
        tc_Main.TabPages.Add(tp_Stammdaten)

        tp_Betriebe = New TabPage("Betriebe") With {.Name = "tp_Betriebe"}
        cb_FilterBetriebe = New ComboBox With {.Name = "cb_FilterBetriebe", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(6, 6), .Width = 180}
        tb_SearchBetriebe = New TextBox With {.Name = "tb_SearchBetriebe", .Location = New Point(192, 6), .Width = 250}
        pnl_FilterBetriebe = New Panel With {.Name = "pnl_FilterBetriebe", .Dock = DockStyle.Top, .Height = 34}
        pnl_FilterBetriebe.Controls.AddRange({cb_FilterBetriebe, tb_SearchBetriebe})
        dgv_Betriebe = New DataGridView With {.Name = "dgv_Betriebe", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        cb_FilterGenehmigungen = New ComboBox With {.Name = "cb_FilterGenehmigungen", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(6, 6), .Width = 180}
        tb_SearchGenehmigungen = New TextBox With {.Name = "tb_SearchGenehmigungen", .Location = New Point(192, 6), .Width = 250}
        cb_MittelGenehmigungen = New ComboBox With {.Name = "cb_MittelGenehmigungen", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(448, 6), .Width = 200}
        pnl_FilterGenehmigungen = New Panel With {.Name = "pnl_FilterGenehmigungen", .Dock = DockStyle.Top, .Height = 34}
        pnl_FilterGenehmigungen.Controls.AddRange({cb_FilterGenehmigungen, tb_SearchGenehmigungen, cb_MittelGenehmigungen})
        dgv_Genehmigungen = New DataGridView With {.Name = "dgv_Genehmigungen", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        sc_Betriebe = New SplitContainer With {.Name = "sc_Betriebe", .Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
        sc_Betriebe.Panel1.Controls.Add(dgv_Betriebe)
        sc_Betriebe.Panel2.Controls.AddRange({dgv_Genehmigungen, pnl_FilterGenehmigungen})
        tp_Betriebe.Controls.AddRange({sc_Betriebe, pnl_FilterBetriebe})
        tc_Main.TabPages.Add(tp_Betriebe)

        tp_Historie = New TabPage("Historie") With {.Name = "tp_Historie"}
        cb_FilterHistorie = New ComboBox With {.Name = "cb_FilterHistorie", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(6, 6), .Width = 180}
        cb_KategorieHistorie = New ComboBox With {.Name = "cb_KategorieHistorie", .DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(192, 6), .Width = 250}
        pnl_FilterHistorie = New Panel With {.Name = "pnl_FilterHistorie", .Dock = DockStyle.Top, .Height = 34}
        pnl_FilterHistorie.Controls.AddRange({cb_FilterHistorie, cb_KategorieHistorie})
        dgv_Historie = New DataGridView With {.Name = "dgv_Historie", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect}
        tp_Historie.Controls.AddRange({dgv_Historie, pnl_FilterHistorie})
        tc_Main.TabPages.Add(tp_Historie)

        Controls.Add(tc_Main)
        Controls.Add(ms_Main)
        MainMenuStrip = ms_Main
        Name = "frm_Main"
        StartPosition = FormStartPosition.CenterScreen
        KeyPreview = True
    End Sub

    Friend WithEvents ms_Main As MenuStrip
    Friend WithEvents tsmi_Datei As ToolStripMenuItem
    Friend WithEvents tsmi_Einstellungen As ToolStripMenuItem
    Friend WithEvents tsmi_Beenden As ToolStripMenuItem
    Friend WithEvents tscb_Server As ToolStripComboBox
    Friend WithEvents tsmi_Mittel As ToolStripMenuItem
    Friend WithEvents tsmi_Alternativen As ToolStripMenuItem
    Friend WithEvents tsmi_Resistenzgruppen As ToolStripMenuItem
    Friend WithEvents tsmi_WirkstoffeResistenzgruppen As ToolStripMenuItem
    Friend WithEvents tsmi_MittelNeu As ToolStripMenuItem
    Friend WithEvents tsmi_MittelKopieren As ToolStripMenuItem
    Friend WithEvents tsmi_MittelSpeichern As ToolStripMenuItem
    Friend WithEvents tsmi_MittelVerwendbar As ToolStripMenuItem
    Friend WithEvents tsmi_MittelLoeschen As ToolStripMenuItem
    Friend WithEvents tsmi_BehandlungslisteEntfernen As ToolStripMenuItem
    Friend WithEvents tp_Stammdaten As TabPage
    Friend WithEvents pnl_FilterStammdaten As Panel
    Friend WithEvents cb_Stammdaten As ComboBox
    Friend WithEvents cb_FilterStammdaten As ComboBox
    Friend WithEvents tb_SearchStammdaten As TextBox
    Friend WithEvents dgv_Stammdaten As DataGridView
    Friend WithEvents tsmi_Behandlungsliste As ToolStripMenuItem
    Friend WithEvents tsmi_Betriebe As ToolStripMenuItem
    Friend WithEvents tsmi_GenehmigungenKopieren As ToolStripMenuItem
    Friend WithEvents tsmi_Koordinaten As ToolStripMenuItem
    Friend WithEvents tsmi_Route As ToolStripMenuItem
    Friend WithEvents tsmi_GenehmigungAnhang As ToolStripMenuItem
    Friend WithEvents tsmi_HistorieAnhang As ToolStripMenuItem
    Friend WithEvents tp_Betriebe As TabPage
    Friend WithEvents pnl_FilterBetriebe As Panel
    Friend WithEvents cb_FilterBetriebe As ComboBox
    Friend WithEvents tb_SearchBetriebe As TextBox
    Friend WithEvents sc_Betriebe As SplitContainer
    Friend WithEvents dgv_Betriebe As DataGridView
    Friend WithEvents pnl_FilterGenehmigungen As Panel
    Friend WithEvents cb_FilterGenehmigungen As ComboBox
    Friend WithEvents tb_SearchGenehmigungen As TextBox
    Friend WithEvents cb_MittelGenehmigungen As ComboBox
    Friend WithEvents dgv_Genehmigungen As DataGridView
    Friend WithEvents tp_Historie As TabPage
    Friend WithEvents pnl_FilterHistorie As Panel
    Friend WithEvents cb_FilterHistorie As ComboBox
    Friend WithEvents cb_KategorieHistorie As ComboBox
    Friend WithEvents dgv_Historie As DataGridView
    Friend WithEvents tsmi_Dateiserver As ToolStripMenuItem
    Friend WithEvents tsmi_ExportServer As ToolStripMenuItem
    Friend WithEvents tsmi_ExportWebsite As ToolStripMenuItem
    Friend WithEvents tsmi_ExportBetriebe As ToolStripMenuItem
    Friend WithEvents tsmi_OrdnerServer As ToolStripMenuItem
    Friend WithEvents tsmi_OrdnerWebsite As ToolStripMenuItem
    Friend WithEvents tsmi_WebsiteBackup As ToolStripMenuItem
    Friend WithEvents tsmi_ImportPsm As ToolStripMenuItem
    Friend WithEvents tsmi_Berichte As ToolStripMenuItem
    Friend WithEvents tsmi_NurAusgewaehlte As ToolStripMenuItem
    Friend WithEvents tsmi_Excel As ToolStripMenuItem
    Friend WithEvents tsmi_ExcelWirkstoffe As ToolStripMenuItem
    Friend WithEvents tsmi_ExcelCasAbgleich As ToolStripMenuItem
    Friend WithEvents tsmi_CasNummer As ToolStripMenuItem
    Friend WithEvents tsmi_Datensicherung As ToolStripMenuItem
    Friend WithEvents tsmi_SicherungErstellen As ToolStripMenuItem
    Friend WithEvents tsmi_SicherungenAnzeigen As ToolStripMenuItem
    Friend WithEvents tsmi_LetzteSicherung As ToolStripMenuItem
    Friend WithEvents tsmi_Wartung As ToolStripMenuItem
    Friend WithEvents tsmi_TabellenKorrigieren As ToolStripMenuItem
    Friend WithEvents tsmi_TabellenSql As ToolStripMenuItem
    Friend WithEvents tsmi_WerteKorrigieren As ToolStripMenuItem
    Friend WithEvents tsmi_AuflagenAnlegen As ToolStripMenuItem
    Friend WithEvents tc_Main As TabControl
    Friend WithEvents tp_Mittel As TabPage
    Friend WithEvents cb_FilterMittel As ComboBox
    Friend WithEvents tb_SearchMittel As TextBox
    Friend WithEvents cb_TypMittel As ComboBox
    Friend WithEvents pnl_FilterMittel As Panel
    Friend WithEvents dgv_Mittel As DataGridView

End Class
