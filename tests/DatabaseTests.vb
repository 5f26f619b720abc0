Imports MySqlConnector

''' <summary>Database backup (SQL Server only) and maintenance.</summary>
Public Class DatabaseTests
    Implements IDisposable

    ''' <summary>
    ''' Main is assigned inside the callback that Start hands to Ui.Run, so it stays Nothing if the
    ''' start never gets that far, which is why Dispose uses ?..
    ''' </summary>
    Private Main As frm_Main

    Public Sub Dispose() Implements IDisposable.Dispose
        Main?.Dispose()
    End Sub

    ''' <summary>Starts the program with the profile; the messages of the start are returned.</summary>
    Private Function Start(Profile As SettingsClientItem) As List(Of String)
        Return Ui.Run(Sub() Main = Ui.StartWith(Profile))
    End Function

    Private Shared Function SqlServer() As SettingsClientItem
        ' The second test counts on these settings giving no working SQL Server connection, so the
        ' SQL Server menus can only report errors.
        Return New SettingsClientItem(Atlas.DatabaseType.SQLServer, New Thebe.DbConnection.LocalDb.Table) With {.HostName = Db.Host, .PortNumber = 1433, .InitialDatabase = "quartier_global", .UserName = "sa", .Password = "x"}
    End Function

    <Fact>
    Public Sub TableOfConditionsIsCreatedOnAnEmptyDatabaseOnce()
        ' Recreating thebe_empty means the start below always finds a database without tables,
        ' whatever an earlier run left behind.
        Using c As New MySqlConnection($"Server={Db.Host};User ID=thebe;Password=thebe"), cmd As New MySqlCommand("DROP DATABASE IF EXISTS thebe_empty; CREATE DATABASE thebe_empty", c)
            c.Open() : cmd.ExecuteNonQuery()
        End Using
        Dim Profile = Db.Profile()
        Profile.InitialDatabase = "thebe_empty"
        Assert.Contains(Start(Profile), Function(t) t.Contains("doesn't exist"))
        Assert.Equal({"Die Tabelle tbl_Auflagen ist vorhanden."}, Ui.Run(Sub() Main.tsmi_AuflagenAnlegen.PerformClick()))
        ' The second click comes after one row is inserted. If that click recreated the table, the
        ' row would be gone, so a count of 1 shows the table is made only once.
        Using c As New MySqlConnection($"Server={Db.Host};Database=thebe_empty;User ID=thebe;Password=thebe"), cmd As New MySqlCommand("INSERT INTO tbl_Auflagen (Auflage) VALUES ('NW605')", c)
            c.Open() : cmd.ExecuteNonQuery()
            Ui.Run(Sub() Main.tsmi_AuflagenAnlegen.PerformClick())
            cmd.CommandText = "SELECT COUNT(*) FROM tbl_Auflagen"
            Assert.Equal(1L, CLng(cmd.ExecuteScalar()))
        End Using
    End Sub

    <Fact>
    Public Sub CorrectTablesShowsItsSqlAndTheSqlServerPathsReportTheFailedConnection()
        Start(SqlServer())
        Dim Scripts As New List(Of String)
        ' The second callback runs for each form the click opens: it keeps the tb_Debug text and
        ' closes the form. Two forms are expected, and the first must open with the USE statement.
        Ui.Run(Sub() Main.tsmi_TabellenSql.PerformClick(), Sub(f)
                                                                Scripts.Add(f.Controls("tb_Debug").Text)
                                                                f.Close()
                                                            End Sub)
        Assert.Equal(2, Scripts.Count)
        Assert.StartsWith("USE quartier_global", Scripts(0))
        Assert.Contains("EXEC sp_rename'tbl_global_pflanzenschutzmittel.MyID', 'MittelID', 'COLUMN';", Scripts(0))
        Assert.Contains("UPDATE tbl_global_kunden SET Aktiviert=0 WHERE Aktiviert IS NULL;", Scripts(1))

        ' With no connection, the value fix and the backup list each give exactly one message. The
        ' backup's last message starts with a fixed header followed by a blank line.
        Assert.Single(Ui.Run(Sub() Main.tsmi_WerteKorrigieren.PerformClick()))
        Assert.StartsWith("Fehler beim Erstellen der Sicherung." & vbCrLf & vbCrLf, Ui.Run(Sub() Main.tsmi_SicherungErstellen.PerformClick()).Last)
        Assert.Single(Ui.Run(Sub() Main.tsmi_SicherungenAnzeigen.PerformClick()))
    End Sub

    <Fact>
    Public Sub BackupOnMySqlSaysItIsNotSupported()
        Start(Db.Reset())
        Dim Texts = Ui.Run(Sub() Main.tsmi_SicherungErstellen.PerformClick())
        Assert.Equal("MySQL wird derzeit nicht unterstützt.", Texts.First)
        Assert.Equal("SqlConnection wurde nicht initialisiert.", Texts.Last)
        ' The last-backup menu repeats the two backup messages and adds its own read error, in
        ' that order. The direct CheckBackupIsRequiered call gives only the first two.
        Assert.Equal({"MySQL wird derzeit nicht unterstützt.", "SqlConnection wurde nicht initialisiert.", "Fehler beim Auslesen der Datensicherungen."}, Ui.Run(Sub() Main.tsmi_LetzteSicherung.PerformClick()))
        Assert.Equal({"MySQL wird derzeit nicht unterstützt.", "SqlConnection wurde nicht initialisiert."}, Ui.Run(Sub() Call New Backup.Database(Main.Connection.MySqlConnection).CheckBackupIsRequiered(Date.Now)))
    End Sub

End Class
