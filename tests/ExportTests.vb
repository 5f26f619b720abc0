Imports System.Xml.Linq

''' <summary>The exports to the file servers, the folder lists and the website backup.</summary>
Public Class ExportTests
    Implements IDisposable

    Private ReadOnly Main As frm_Main
    ''' <summary>The FTP and SFTP server of .ci/services keeps its files here.</summary>
    Private Const Home As String = "/home/thebe/files"

    ''' <summary>
    ''' Removing the three folders the exports write under Home lets every test start from empty
    ''' remote folders.
    ''' </summary>
    Public Sub New()
        For Each d In {"server", "web", "muster"}
            If IO.Directory.Exists(IO.Path.Combine(Home, d)) Then IO.Directory.Delete(IO.Path.Combine(Home, d), True)
        Next
        Dim Profile = Db.Seed()
        With Profile
            ' The main server is reached over FTP at /files/server, and the assertions read the
            ' result under Home/server, so the FTP root lies one level above Home. The website
            ' server is SFTP and gets the full path Home/web.
            .FileServerHostName = Db.Host : .FileServerPortNumber = 2121 : .FileServerProtocol = WinSCP.Protocol.Ftp : .FileServerFtpSecure = WinSCP.FtpSecure.None
            .FileServerUserName = "thebe" : .FileServerPassword = "thebe" : .FileServerRootDirectory = "/files/server"
            .FileServerHostName_Website = Db.Host : .FileServerPortNumber_Website = 2222 : .FileServerProtocol_Website = WinSCP.Protocol.Sftp
            .FileServerUserName_Website = "thebe" : .FileServerPassword_Website = "thebe" : .FileServerRootDirectory_Website = Home & "/web"
        End With
        ' The farm names, approval texts and file counts asserted below rely on the rows that
        ' Farms.sql adds on top of the seed.
        Db.Exec(IO.File.ReadAllText(Db.RepoFile("tests", "data", "Farms.sql")))
        Main = Ui.StartWith(Profile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Main.Dispose()
    End Sub

    ''' <summary>
    ''' The helper clicks the item, waits until Ui.Seen holds exactly one text and returns that
    ''' text. Single fails if the run collected no text or several.
    ''' </summary>
    Private Function Export(Item As ToolStripMenuItem) As String
        Return Ui.Run(Sub()
                          Item.PerformClick()
                          Ui.WaitFor(Function() Ui.Seen.Count = 1)
                      End Sub).Single
    End Function

    <Fact>
    Public Sub EachModeWritesItsFilesIntoTheRightFolders()
        ' The server export writes five files, the website export two and the farm export one,
        ' each into its own folder below Home.
        Assert.StartsWith("Export abgeschlossen (5 Dateien)", Export(Main.tsmi_ExportServer))
        Assert.Equal({"DS_Quartierverwaltung.xml", "KeyFile_Behandlungslisten.xml", "KeyFile_Genehmigungen.xml", "KeyFile_Historie.xml", "KeyTable.xml"},
                     IO.Directory.GetFiles(Home & "/server/data").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f))
        Dim DataSet = XDocument.Load(Home & "/server/data/DS_Quartierverwaltung.xml")
        Assert.Equal({"Alpha", "Beta", "Delta", "Gamma"}, DataSet.Root.Elements("tbl_gb_mittel").Select(Function(e) e.Element("MittelBezeichnung").Value).OrderBy(Function(q) q))
        Dim Keys = XDocument.Load(Home & "/server/data/KeyFile_Genehmigungen.xml")
        Assert.Contains("1.pdf", Keys.Descendants("PDFLink").Select(Function(e) e.Value))
        Assert.Contains("Gärtnerei Muster", XDocument.Load(Home & "/server/data/KeyTable.xml").Descendants("Betrieb").Select(Function(e) e.Value))

        Assert.StartsWith("Export abgeschlossen (2 Dateien)", Export(Main.tsmi_ExportWebsite))
        Assert.True(IO.File.Exists(Home & "/web/website/DS_Quartierverwaltung.xml"))

        Assert.StartsWith("Export abgeschlossen (1 Dateien)", Export(Main.tsmi_ExportBetriebe))
        Dim Farm = XDocument.Load(Home & "/muster/data/DS_Quartierverwaltung.xml")
        ' These approvals are compared in file order, not sorted, so the export must keep the
        ' order Erste, Zweite, Alt.
        Assert.Equal({"Erste", "Zweite", "Alt"}, Farm.Root.Elements("tbl_gb_genehmigungen").Select(Function(e) e.Element("Zusatztext").Value))
    End Sub

    <Fact>
    Public Sub ExportFilesKeepTheirPathAndEveryCsvField()
        Using File As New Api.TransferFile(IO.Path.Combine("data", "in", "a.xml"), {1})
            ' The path below "data" becomes the remote name with forward slashes, so data/in/a.xml
            ' gives in/a.xml.
            Assert.Equal("in/a.xml", File.GetRemoteFileName("data"))
        End Using
        Dim Table As New DataTable
        Table.Columns.Add("Text", GetType(String)) : Table.Columns.Add("Key", GetType(Guid)) : Table.Columns.Add("Nr", GetType(Integer))
        Dim Key = Guid.NewGuid
        ' Every field is quoted and followed by a semicolon, and inner quotes are doubled: Sorte
        ' "Elstar" is written as "Sorte ""Elstar""". The Guid and the 7 are quoted as well.
        Table.Rows.Add("Sorte ""Elstar""", Key, 7)
        ' This folder is new and is not created here, so a True result shows that DataTableToCsv
        ' creates it.
        Dim Csv As New IO.FileInfo(IO.Path.Combine(IO.Path.GetTempPath, "thebe-csv-" & Guid.NewGuid.ToString("N"), "t.csv"))
        Assert.True(DataTableToCsv(Table, Csv))
        Assert.Equal({"""Text"";""Key"";""Nr"";", $"""Sorte """"Elstar"""""";""{Key}"";""7"";"}, IO.File.ReadAllLines(Csv.FullName).Take(2))
    End Sub

    <Fact>
    Public Sub WrongPasswordOfTheFileServerIsReported()
        Main.Connection.FileServerPassword = "falsch"
        ' The text starts with the prefix that Session.Open puts on a failed connection.
        Assert.StartsWith("Connection failed", Export(Main.tsmi_ExportServer))
    End Sub

    <Fact>
    Public Sub FolderListShowsTheRemoteFoldersAndTheirFiles()
        Export(Main.tsmi_ExportServer)
        Dim Folders As String() = Nothing, Files As String() = Nothing
        Ui.Run(Sub() Main.tsmi_OrdnerServer.PerformClick(),
               Sub(f)
                   Dim Manager = CType(f, Atlas.FileManager.frm_FileManager)
                   Folders = Manager.lb_Folders.Items.Cast(Of Atlas.FileManager.FolderData).Select(Function(q) q.Description).ToArray
                   ' Index 1 is the "Daten" entry. Its files must be in dgv_Files by the next
                   ' line, where KeyTable.xml from the export is expected.
                   Manager.lb_Folders.SelectedIndex = 1
                   Files = Manager.dgv_Files.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("Name").Value)).ToArray
                   f.Close()
               End Sub)
        Assert.Equal({"Root", "Daten", "Historie", "Installation", "PDF", "Öffentlich", "Webseite"}, Folders)
        Assert.Contains("KeyTable.xml", Files)
    End Sub

    <Fact>
    Public Sub WebsiteBackupDownloadsTheWebsiteIntoAZip()
        IO.File.WriteAllText(IO.Directory.CreateDirectory(Home & "/web/website").FullName & "/index.html", "<html/>")
        Dim Target = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath, "thebe-backup-" & Guid.NewGuid.ToString("N")))
        ' Setting this folder first makes the zip land in the fresh temp folder. Ui.Run answers
        ' the dialogs it meets with Yes, OK and OK, in that order.
        This.R.LastLocalBackupDirectory = Target
        Dim Texts = Ui.Run(Sub() Main.tsmi_WebsiteBackup.PerformClick(), DialogResult.Yes, DialogResult.OK, DialogResult.OK)
        Dim Zip = Target.GetFiles("Website_*.zip").Single
        Using Archive = IO.Compression.ZipFile.OpenRead(Zip.FullName)
            Assert.Contains("website/index.html", Archive.Entries.Select(Function(q) q.FullName.Replace("\", "/")))
        End Using
        ' The website held one file, index.html, hence "1 Dateien". The last text names the zip's
        ' full path, and the folder setting stays at Target.
        Assert.StartsWith("1 Dateien gesichert nach " & Zip.FullName, Texts.Last)
        Assert.Equal(Target.FullName, This.R.LastLocalBackupDirectory.FullName)
    End Sub

End Class
