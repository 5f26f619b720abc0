''' <summary>The import from the federal PSM API (sample files of stubs/PSM).</summary>
Public Class ImportTests
    Implements IDisposable

    ''' <summary>
    ''' Checks the import from the PSM API sample files against a freshly seeded database, with each
    ''' test getting its own copy of the files and its own main window. The constructor copies the
    ''' sample files into a private temp folder and points the agent at it, so a test can edit a
    ''' file without touching the originals; Dispose clears that setting again. Import clicks the
    ''' menu command and returns the text of the one window the import shows. Rows flattens a query
    ''' into one sorted string, so table contents can be compared with Assert.Equal. Merged calls a
    ''' merge directly and closes any error window it opens.
    ''' </summary>
    Private ReadOnly Main As frm_Main
    ''' <summary>
    ''' A fresh folder for each test instance, so the wirkstoff.json rewritten by one test never
    ''' reaches another.
    ''' </summary>
    Private ReadOnly Files As String = IO.Path.Combine(IO.Path.GetTempPath, "thebe-psm-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        IO.Directory.CreateDirectory(Files)
        ' The sample files are expected in a PSM folder beside the test binaries; working on
        ' copies lets the second import read an edited file.
        For Each f In IO.Directory.GetFiles(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PSM"))
            IO.File.Copy(f, IO.Path.Combine(Files, IO.Path.GetFileName(f)))
        Next
        Atlas.Quartier.Api.PSM.Agent.Directory = Files
        Main = Ui.StartWith(Db.Seed())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Dispose()
        ' Agent.Directory is shared static state, so it is emptied and later test classes no
        ' longer read this folder.
        Atlas.Quartier.Api.PSM.Agent.Directory = String.Empty
    End Sub

    Private Function Import() As String
        Return Ui.Run(Sub()
                          Main.tsmi_ImportPsm.PerformClick()
                          ' The import runs asynchronously. Waiting for one window inside Run
                          ' means its report has been shown and closed before Run returns, and
                          ' Single fails if the import opened no window or several.
                          Ui.WaitFor(Function() Ui.Seen.Count = 1)
                      End Sub).Single
    End Function

    Private Shared Function Rows(Sql As String) As String
        ' GROUP_CONCAT with ORDER BY gives a result that does not depend on row order; for
        ' example, rows 'b' and 'a' become 'a | b'.
        Return CStr(Db.Exec($"SELECT GROUP_CONCAT(x ORDER BY x SEPARATOR ' | ') FROM ({Sql}) q"))
    End Function

    <Fact>
    Public Sub ImportMergesTheApiDataAndASecondImportUpdates()
        Dim Report = Import()
        Assert.Contains("Wirkstoffe: 4 übernommen", Report)
        Assert.Contains("Mittel der API: 3", Report)
        Assert.Equal("0815 Captan | 0816 Folpet | 0900 Pirimicarb | 0999 Cyprodinil", Rows("SELECT CONCAT(WirkstoffNr, ' ', Wirkstoff) x FROM tbl_Wirkstoffe"))
        Assert.Equal("Achtung | GHS07 Ausrufezeichen | NB663 Nicht bienengefährlich | NN410 Schonend für Nützlinge", Rows("SELECT TRIM(CONCAT(KodeID, ' ', IFNULL(Zusatz, ''))) x FROM tbl_Kennzeichnungen"))
        Assert.Equal("NW605 Abstand zu Oberflächengewässern 5 m | SB001 Schutzhandschuhe tragen", Rows("SELECT CONCAT(KodeID, ' ', ZusatzText) x FROM tbl_Schutzausruestung"))
        Assert.Equal("SF245 Wiederbetreten erst nach 24 Stunden", Rows("SELECT CONCAT(KodeID, ' ', Zusatz) x FROM tbl_Fristen"))
        Dim Mappings = "SELECT CONCAT(m.MittelID, '-', k.KodeID) x FROM tbl_Mapping_Kennzeichnungen m JOIN tbl_Kennzeichnungen k ON k.KennzeichnungID=m.KennzeichnungID"
        Assert.Equal("1-NB663 | 2-Achtung | 2-GHS07 | 3-NN410", Rows(Mappings))
        Assert.Equal("1-1 | 3-1", Rows("SELECT CONCAT(MittelID, '-', SchutzID) x FROM tbl_Mapping_Schutzausruestung"))
        Assert.Equal("1-1-500.0000 | 2-1-800.0000 | 2-2-100.0000 | 3-3-500.0000", Rows("SELECT CONCAT(MittelID, '-', WirkstoffID, '-', Menge) x FROM tbl_Mapping_MittelWirkstoffe"))

        ' Renames one substance in the copied file, so the second import has to update the
        ' existing row instead of adding a new one.
        IO.File.WriteAllText(IO.Path.Combine(Files, "wirkstoff.json"), IO.File.ReadAllText(IO.Path.Combine(Files, "wirkstoff.json")).Replace("""Captan""", """Captan neu"""))
        Import()
        Assert.Equal("0815 Captan neu | 0816 Folpet | 0900 Pirimicarb | 0999 Cyprodinil", Rows("SELECT CONCAT(WirkstoffNr, ' ', Wirkstoff) x FROM tbl_Wirkstoffe"))
        ' The mappings and their count are the same after the second import, which shows that
        ' importing again adds no duplicates.
        Assert.Equal("1-NB663 | 2-Achtung | 2-GHS07 | 3-NN410", Rows(Mappings))
        Assert.Equal(4L, CLng(Db.Exec("SELECT COUNT(*) FROM tbl_Mapping_MittelWirkstoffe")))
    End Sub

    ''' <summary>Runs a merge while its error message is closed; its result is returned.</summary>
    Private Shared Function Merged(Merge As Func(Of Task(Of Atlas.Quartier.Api.PSM.MergeResult))) As String
        ' Declared outside the lambda so the task can still be reached after Run returns.
        Dim Result As Task(Of Atlas.Quartier.Api.PSM.MergeResult) = Nothing
        Ui.Run(Sub()
                   Result = Merge()
                   ' The wait stays inside Run so the timer keeps closing the error window of the
                   ' failed merge while it runs.
                   Ui.WaitFor(Function() Result.IsCompleted)
               End Sub)
        Return Result.Result.ToString
    End Function

    <Fact>
    Public Sub MergeThatFailsHalfwayIsRolledBackAndCountsNothing()
        ' These CHECK constraints reject the second item of each merge at the database after the
        ' first item has been sent, so the test shows whether the first write survives.
        Db.Exec("ALTER TABLE tbl_Mapping_MittelWirkstoffe ADD CHECK (WirkstoffID > 0); ALTER TABLE tbl_Mapping_Fristen ADD CHECK (FristID > 0)")
        Assert.Equal("0 übernommen, 0 entfernt", Merged(Function() New Api.PSM.WirkstoffMappingCollection(Main.Connection).MergeAsync(
            {New Atlas.Quartier.Wirkstoff With {.MittelID = 3, .WirkstoffID = 2}, New Atlas.Quartier.Wirkstoff With {.MittelID = 3, .WirkstoffID = 0}})))
        ' The closed error window carries the database's constraint message.
        Assert.Contains("CONSTRAINT", Ui.Seen.Single)
        ' The valid 3-2 item is absent and the seeded rows are unchanged, so the first insert was
        ' undone.
        Assert.Equal("1-1 | 2-1 | 2-2 | 3-3", Rows("SELECT CONCAT(MittelID, '-', WirkstoffID) x FROM tbl_Mapping_MittelWirkstoffe"))
        Assert.Equal("0 übernommen, 0 entfernt", Merged(Function() New Api.PSM.WiederbetretungsfristMappingCollection(Main.Connection).MergeAsync(
            {New Atlas.Quartier.Wiederbetretungsfrist With {.MittelID = 3, .FristID = 1}, New Atlas.Quartier.Wiederbetretungsfrist With {.MittelID = 3, .FristID = 0}})))
        Assert.Equal("2-1", Rows("SELECT CONCAT(MittelID, '-', FristID) x FROM tbl_Mapping_Fristen"))
    End Sub

End Class
