''' <summary>
''' The main window's reports (through List &amp; Label) and Excel exports of the substances.
''' </summary>
Partial Public Class frm_Main

    ''' <summary>One menu per report of ReportCollection, with an item per print action.</summary>
    Private Sub Fill_Berichte()
        ' Each entry pairs a German caption with a print action. PrintCopyCollection has no entry,
        ' so these menus do not offer it.
        Dim Actions = {("Vorschau", ThebeExport.PrintAction.PrintPreview), ("Drucken", ThebeExport.PrintAction.PrintCopy), ("PDF", ThebeExport.PrintAction.ExportPDFFile),
                       ("TIF", ThebeExport.PrintAction.ExportTIFFile), ("Designer", ThebeExport.PrintAction.OpenProjectInDesigner)}
        ' One submenu per report of the collection built in Export mode, captioned with the report
        ' file's name.
        For Each Report In New ThebeExport.ReportCollection(ThebeExport.ReportMode.Export)
            Dim Menu As New ToolStripMenuItem(Report.File.Name)
            For Each Action In Actions
                ' The tag carries report and action as one tuple, so the single shared handler
                ' learns both from the clicked item. Its shape must match the cast in
                ' Bericht_Click.
                Menu.DropDownItems.Add(New ToolStripMenuItem(Action.Item1, Nothing, AddressOf Bericht_Click) With {.Tag = (Report, Action.Item2)})
            Next
            tsmi_Berichte.DropDownItems.Add(Menu)
        Next
    End Sub

    ''' <summary>The report of the menu item with the selected products (or all usable ones) as data.</summary>
    Private Sub Bericht_Click(sender As Object, e As EventArgs)
        ' This cast restores the tuple stored in the Tag by Fill_Berichte. A tuple of another
        ' shape there would make this cast throw.
        Dim Choice = CType(CType(sender, ToolStripMenuItem).Tag, (Report As ThebeExport.ReportItem, Action As ThebeExport.PrintAction))
        ' These IDs are only used when tsmi_NurAusgewaehlte is checked. Otherwise the report gets
        ' every product of SharedLists.LstMittel, regardless of the grid's filter or selection.
        Dim Selected = dgv_Mittel.GetSelectedMittel.Select(Function(q) q.MittelID).ToList
        Dim Data As New ThebeExport.MittelListe With {
            .Items = If(tsmi_NurAusgewaehlte.Checked, Mittel.Where(Function(q) Selected.Contains(q.MittelID)).ToList, SharedLists.LstMittel.ToList),
            .Top = New ThebeExport.TextItem With {.Text = ThebeExport.DefaultText.CenterText},
            .Bottom = New ThebeExport.TextItem With {.Text = Choice.Report.File.Name}}
        ' A TIF export reuses the report's export path with the extension swapped, e.g.
        ' "Liste.pdf" becomes "Liste.tif". Every other action keeps the report's ExportFile.
        Dim ExportFile = If(Choice.Action = ThebeExport.PrintAction.ExportTIFFile, New IO.FileInfo(IO.Path.ChangeExtension(Choice.Report.ExportFile.FullName, ".tif")), Choice.Report.ExportFile)
        Try
            ThebeExport.Print.LLPrint(Choice.Action, Choice.Report.File, Data, ExportFile, False, combit.ListLabel23.LlProject.List)
            ' The saved-file message appears only for the two export actions, and only when the
            ' file exists once LLPrint returns.
            If {ThebeExport.PrintAction.ExportPDFFile, ThebeExport.PrintAction.ExportTIFFile}.Contains(Choice.Action) AndAlso ExportFile.Exists Then
                MessageBox.Show($"Der Bericht wurde gespeichert: {ExportFile.FullName}", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Any failure of the print or the export ends here as a message box, so the click
            ' handler does not throw.
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub tsmi_ExcelWirkstoffe_Click(sender As Object, e As EventArgs) Handles tsmi_ExcelWirkstoffe.Click
        Try
            ' Every substance of the server is read and handed to the ToXlsx extension, which
            ' decides where the workbook goes.
            Call New WirkstoffCollection(Connection).ToList.ToXlsx()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>Each substance of the database with the names of the API that contain its name.</summary>
    Private Sub tsmi_ExcelCasAbgleich_Click(sender As Object, e As EventArgs) Handles tsmi_ExcelCasAbgleich.Click
        Try
            ' The API names are loaded once, so every database substance is compared against the
            ' same list.
            Dim ApiNames = New Atlas.Quartier.Api.PSM.Agent(Connection).Data.LstWirkstoff.Select(Function(w) w.WirkstoffBezeichnung).ToList
            Call New WirkstoffCollection(Connection).Select(Function(w)
                                                                 ' A hit is any API name that contains the database
                                                                 ' name, ignoring case. For example "Kupfer" matches
                                                                 ' "Kupferhydroxid" and "Kupferoxychlorid", which
                                                                 ' gives Results 2 and NameApi "Kupferhydroxid,
                                                                 ' Kupferoxychlorid". An empty name matches every API
                                                                 ' name, because IndexOf of an empty string is 0.
                                                                 Dim Hits = ApiNames.Where(Function(n) n.IndexOf(w.Wirkstoff, StringComparison.OrdinalIgnoreCase) >= 0).ToList
                                                                 Return New WirkstoffCasMatch(w) With {.NameApi = String.Join(", ", Hits), .Results = Hits.Count}
                                                             End Function).ToList.ToXlsx()
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>Asks for the CAS number of the substance chosen in the master-data list and saves it.</summary>
    Private Async Sub tsmi_CasNummer_Click(sender As Object, e As EventArgs) Handles tsmi_CasNummer.Click
        ' The row must come from the master-data grid while it shows items of type WirkstoffItem.
        ' A row of another list fails the TryCast and leads to the hint.
        Dim Item = TryCast(dgv_Stammdaten.CurrentRow?.DataBoundItem, WirkstoffItem)
        If Item Is Nothing Then MessageBox.Show("Bitte in den Stammdaten einen Wirkstoff wählen.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub
        Dim Number = InputBox($"CAS-Nummer für {Item.Wirkstoff}:", Application.ProductName, Item.CASNumber)
        ' InputBox returns an empty string both on Cancel and on an empty entry, so in either case
        ' nothing is changed or saved.
        If Number.Length = 0 Then Exit Sub
        ' The number is set on the item before the save, so the grid shows it even when the save
        ' reports False.
        Item.CASNumber = Number
        Try
            Dim Saved = Await Item.UpdateCASNumberAsync(Connection)
            MessageBox.Show(If(Saved, "Die CAS-Nummer wurde gespeichert.", "Die CAS-Nummer wurde nicht gespeichert."), Application.ProductName, MessageBoxButtons.OK, If(Saved, MessageBoxIcon.Information, MessageBoxIcon.Warning))
        Catch ex As Exception
            MessageBox.Show(ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
