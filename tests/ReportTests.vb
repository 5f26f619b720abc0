Imports NPOI.XSSF.UserModel

''' <summary>Reports through List &amp; Label; Excel exports of the substances.</summary>
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' Tests the report exports of the main window and the Excel exports of the substances, reading
    ''' back the files they write. Exports go to a Thebe folder on the desktop, which the
    ''' constructor deletes first so that each test finds only its own files. Item finds a report
    ''' command in the Berichte menu by report file name and action. Sheet opens the only xlsx file
    ''' there, deletes it and returns its rows as cell texts joined by |, so that the next export is
    ''' again the only one.
    ''' </summary>
    Private ReadOnly Main As frm_Main
    Private ReadOnly Desktop As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "Thebe")

    Public Sub New()
        If IO.Directory.Exists(Desktop) Then IO.Directory.Delete(Desktop, True)
        Thebe.My.MySettings.Default.Global_FilterMittel = CInt(Filters.MittelValue.Bezeichnung)
        Main = Ui.StartWith(Db.Seed())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Dispose()
    End Sub

    Private Function Item(Report As String, Action As String) As ToolStripMenuItem
        ' The two Single calls make a missing or doubled menu entry fail the test.
        Return CType(Main.tsmi_Berichte.DropDownItems.OfType(Of ToolStripMenuItem).Single(Function(m) m.Text = Report).DropDownItems.OfType(Of ToolStripMenuItem).Single(Function(m) m.Text = Action), ToolStripMenuItem)
    End Function

    <Fact>
    Public Sub EachReportExportsTheSelectedProducts()
        Main.tsmi_NurAusgewaehlte.Checked = True
        Main.dgv_Mittel.ClearSelection()
        Main.dgv_Mittel.Rows(0).Selected = True
        ' With only the selected products exported, rows 0 and 3 (Alpha and Gamma) are selected,
        ' and Beta is not.
        Main.dgv_Mittel.Rows(3).Selected = True
        For Each Report In {"MittelGesamt.lst", "Anwendungsbestimmungen.lst", "Resistenzgruppen.lst", "PersSchutz.lst", "Wiederbetretung.lst"}
            ' Each report is saved under its own name with the current year.
            Dim File = IO.Path.Combine(Desktop, "Export Mittel gesamt", $"{IO.Path.GetFileNameWithoutExtension(Report)}_{Date.Now.Year}.pdf")
            Assert.Equal({"Der Bericht wurde gespeichert: " & File}, Ui.Run(Sub() Item(Report, "PDF").PerformClick()))
            ' Code page 1252 maps each byte to one character; the product names appear in the PDF
            ' as strings in parentheses.
            Dim Text = IO.File.ReadAllText(File, System.Text.Encoding.GetEncoding(1252))
            Assert.StartsWith("%PDF-1.4", Text)
            Assert.Contains("(Alpha)", Text) : Assert.Contains("(Gamma)", Text) : Assert.DoesNotContain("(Beta)", Text)
        Next
        Ui.Run(Sub() Item("MittelGesamt.lst", "TIF").PerformClick())
        Using Image = Drawing.Image.FromFile(IO.Path.Combine(Desktop, "Export Mittel gesamt", $"MittelGesamt_{Date.Now.Year}.tif"))
            Assert.Equal(1240, Image.Width)
        End Using
        ' The preview is expected to report the path of the report file under Reports in the
        ' working directory.
        Assert.Equal({"Vorschau: " & IO.Path.Combine(Environment.CurrentDirectory, "Reports", "MittelGesamt.lst")}, Ui.Run(Sub() Item("MittelGesamt.lst", "Vorschau").PerformClick()))
    End Sub

    <Fact>
    Public Sub MissingReportFileShowsTheMessage()
        Dim File = IO.Path.Combine(Environment.CurrentDirectory, "Reports", "PersSchutz.lst")
        ' The report is moved aside and put back in Finally, so a failed assertion does not leave
        ' later tests without it.
        IO.File.Move(File, File & ".weg")
        Try
            Assert.Equal({$"Der Bericht {File} ist nicht vorhanden."}, Ui.Run(Sub() Item("PersSchutz.lst", "PDF").PerformClick()))
        Finally
            IO.File.Move(File & ".weg", File)
        End Try
    End Sub

    Private Function Sheet(Prefix As String) As String()
        ' Single fails if an earlier xlsx file was not removed.
        Dim File = IO.Directory.GetFiles(Desktop, "*.xlsx").Single
        Using Stream = IO.File.OpenRead(File)
            Dim Book As New XSSFWorkbook(Stream)
            Dim s = Book.GetSheetAt(0)
            IO.File.Delete(File)
            ' LastRowNum is zero-based, hence the +1.
            Return Enumerable.Range(0, s.LastRowNum + 1).Select(Function(i) String.Join("|", s.GetRow(i).Cells.Select(Function(c) c.ToString))).ToArray
        End Using
    End Function

    <Fact>
    Public Sub ExcelFilesHoldTheSubstancesAndTheirApiMatches()
        Ui.Run(Sub() Main.tsmi_ExcelWirkstoffe.PerformClick())
        ' Columns without a value still appear as empty parts between the bars; Folpet, for
        ' example, has no unit, remark or CAS number.
        Assert.Equal({"Wirkstoff|Wirkstoff (EN)|WirkstoffNr|Einheit|Bemerkung|CAS-Nummer", "Captan|captan|0815|||133-06-2", "Folpet|folpet|0816|||", "Pirimicarb|pirimicarb|0900|||"}, Sheet("Wirkstoffe"))
        Ui.Run(Sub() Main.tsmi_ExcelCasAbgleich.PerformClick())
        ' Row 1 is the first data row, after the header.
        Assert.Equal("Captan|captan|133-06-2|Captan|Captan|1", Sheet("Abgleich")(1))
    End Sub

    <Fact>
    Public Sub CasNumberIsNotSavedOnMySql()
        Main.cb_Stammdaten.SelectedItem = "Wirkstoffe"
        Dim Substance = CType(Main.dgv_Stammdaten.Rows(0).DataBoundItem, WirkstoffItem)
        Substance.CASNumber = "1-2-3"
        ' On the MySQL profile the update is expected to return False, and the stored CAS number
        ' stays as seeded.
        Assert.False(Substance.UpdateCASNumberAsync(Main.Connection).Result)
        Assert.Equal("133-06-2", CStr(Db.Exec("SELECT CASNumber FROM tbl_Wirkstoffe WHERE WirkstoffID=1")))
    End Sub

End Class
