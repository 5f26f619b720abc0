' Creates SQL Server backups of the connection's current database and reads the backup history
' kept in msdb. Create turns a Settings object into a BACKUP DATABASE statement; GetBackups and
' GetBackupFiles query the history, GetLastBackup picks the newest finish date, and
' CheckBackupIsRequiered uses these to let AskForBackup offer a new backup through Create. Only
' the SqlConnection constructor stores a connection; the MySqlConnector one just shows a message,
' so later calls stop at their connection checks. Problems are mostly reported by message boxes
' plus False, an empty table or a default date.
Imports System.Text
Imports System.Windows.Forms
Imports Atlas
Imports Atlas.Extensions
Imports Atlas.Common.DefaultValues

Namespace Backup

Public NotInheritable Class Database
   ''' <summary>
   ''' Appended to the weekday-based file names built by Settings.GenerateDailyFile.
   ''' </summary>
   Public Const FileExtension As String = ".bak"
   ''' <summary>
   ''' A backup counts as outdated only when its rounded age in days exceeds this, so eight days or
   ''' more triggers the prompt.
   ''' </summary>
   Private Const OutdatedAfterDays As Integer = 7

   Public Sub New(ByVal Connection As Microsoft.Data.SqlClient.SqlConnection)
      If Connection Is Nothing Then
         MessageBox.Show("Connection wurde nicht initialisiert.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
         Exit Sub
      End If

      _SqlConnection = Connection
   End Sub

   Private _SqlConnection As Microsoft.Data.SqlClient.SqlConnection = Nothing
   Private ReadOnly Property SqlConnection() As Microsoft.Data.SqlClient.SqlConnection
      Get
         Return _SqlConnection
      End Get
   End Property


   Public Sub New(ByVal Connection As MySqlConnector.MySqlConnection)
      If Connection Is Nothing Then
         MessageBox.Show("Connection wurde nicht initialisiert.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
         Exit Sub
      End If

      MessageBox.Show("MySQL wird derzeit nicht unterstützt.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
   End Sub

   Private _MySqlConnection As MySqlConnector.MySqlConnection = Nothing
   Private ReadOnly Property MySqlConnection() As MySqlConnector.MySqlConnection
      Get
         Return _MySqlConnection
      End Get
   End Property


   ''' <summary>
   ''' Checks Settings, connection and file name in that order, then builds and runs one T-SQL
   ''' batch; returns True only when execution raised no exception.
   ''' </summary>
   Public Function Create(ByVal Settings As Backup.Database.Settings) As Boolean
      If Settings Is Nothing Then
         MessageBox.Show("Settings wurde nicht initialisiert.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
         Return False
      End If

      If SqlConnection Is Nothing Then
         MessageBox.Show("SqlConnection wurde nicht initialisiert.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
         Return False
      End If

      If String.IsNullOrWhiteSpace(Settings.BackupFile) Then
         MessageBox.Show("Es wurde kein Dateiname für die zu erstellende Datensicherung angegeben.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
         Return False
      End If


      Dim SqlBuilder As New StringBuilder
      With SqlBuilder
         ' With a target folder, the batch first has the server create it through
         ' xp_create_subdir, so the folder is made on the server side.
         If Not Settings.BackupPath.IsEmptyOrNothing Then
            .AppendLine("EXEC master.dbo.xp_create_subdir " & Atlas.Connector.Format.RealSQLEscape(Settings.BackupPath) & ";")
         End If
         .Append("BACKUP DATABASE [" & SqlConnection.Database & "]")
         .Append(" TO DISK = N" & Atlas.Connector.Format.RealSQLEscape(Settings.BackupFile))
         .Append(" WITH NOFORMAT")
         ' NOINIT appends the new backup set to an existing file; INIT overwrites the sets already
         ' in it.
         .Append(", " & If(Settings.AppendBackupToFile, "NOINIT", "INIT"))
         If Not Settings.Description.IsEmptyOrNothing Then
            .Append(", NAME = N" & Atlas.Connector.Format.RealSQLEscape(Settings.Description))
         End If
         ' SKIP ignores expiration checks on existing sets, and STATS = 10 makes the server report
         ' progress in ten-percent steps.
         .Append(", SKIP, NOREWIND, NOUNLOAD, STATS = 10;")
      End With


      Dim Result As String = String.Empty
      Try

         Using cmd As New Microsoft.Data.SqlClient.SqlCommand(SqlBuilder.ToString(), SqlConnection)
            With cmd
               ' The connection is opened only if needed and is not closed afterwards, since
               ' disposing the command leaves it open.
               If Not .Connection.State = ConnectionState.Open Then
                  .Connection.Open()
               End If
               .ExecuteNonQuery()
            End With
         End Using

      Catch ex As Exception
         ' Any failure, from opening the connection to the backup itself, becomes its message and
         ' is reported below.
         Result = ex.Message
      End Try

      If Result.Length > 0 Then
         MessageBox.Show("Fehler beim Erstellen der Sicherung." & Atlas.Common.Cnst.CrLf & Atlas.Common.Cnst.CrLf & Result, Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
         Return False
      End If

      ' Silent suppresses only this success message; errors are still shown.
      If Not Settings.Silent Then
         MessageBox.Show("Sicherung erfolgreich.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Information)
      End If

      Return True
   End Function


   ''' <summary>
   ''' Returns one row per backup media entry of the current database, newest first; without a
   ''' connection the table comes back with no columns, which GetLastBackup treats as a read error.
   ''' </summary>
   Public Function GetBackups() As DataTable
      Dim Table As New DataTable("DT_Backups")
      If SqlConnection Is Nothing Then
         MessageBox.Show("SqlConnection wurde nicht initialisiert.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
         Return Table
      End If

      Dim SqlBuilder As New StringBuilder
      With SqlBuilder
         .Append("SELECT ")
         .Append("SERVERPROPERTY('Servername') AS Server, msdb.dbo.backupset.database_name, msdb.dbo.backupset.name, msdb.dbo.backupset.backup_finish_date, msdb.dbo.backupmediafamily.physical_device_name, ")
         ' backup_size is in bytes, so two divisions by 1024 give megabytes: 52428800 bytes become
         ' 50.
         .Append("ROUND(msdb.dbo.backupset.backup_size / 1024 / 1024, 2) AS BackupSize, ")
         .Append("msdb.dbo.backupset.description, msdb.dbo.backupset.user_name")
         ' DATEDIFF with DAY counts calendar-day boundaries, so a backup from late yesterday shows
         ' 1 even if it is under 24 hours old.
         .Append(", DATEDIFF(DAY, msdb.dbo.backupset.backup_finish_date, GETDATE()) AS DaysAgo")
         .Append(" FROM msdb.dbo.backupmediafamily")
         .Append(" INNER JOIN msdb.dbo.backupset ON msdb.dbo.backupset.media_set_id=msdb.dbo.backupmediafamily.media_set_id")
         .Append(" WHERE msdb.dbo.backupset.database_name=@database_name AND NOT msdb.dbo.backupset.name IS NULL")
         .Append(" ORDER BY msdb.dbo.backupset.backup_finish_date DESC, msdb.dbo.backupset.database_name ASC")
      End With

      Using da As New Microsoft.Data.SqlClient.SqlDataAdapter(SqlBuilder.ToString(), SqlConnection)
         With da
            ' Add lets Fill create the columns from the result, so a table filled with zero rows
            ' still has columns and differs from the early return.
            .MissingSchemaAction = MissingSchemaAction.Add
            With .SelectCommand.Parameters
               .AddWithValue("@database_name", SqlConnection.Database)
            End With
            .Fill(Table)
         End With
      End Using

      Return Table
   End Function

   ''' <summary>
   ''' Lists each distinct physical file of the current database's backups, grouped so a file
   ''' holding several appended sets appears once; CheckBackupIsRequiered uses only the row count.
   ''' </summary>
   Private Function GetBackupFiles() As DataTable
      Dim Table As New DataTable("DT_BackupFiles")
      If SqlConnection Is Nothing Then
         MessageBox.Show("SqlConnection wurde nicht initialisiert.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
         Return Table
      End If

      Dim SqlBuilder As New StringBuilder
      With SqlBuilder
         .Append("SELECT ")
         .Append("msdb.dbo.backupmediafamily.physical_device_name")
         .Append(" FROM msdb.dbo.backupmediafamily")
         .Append(" INNER JOIN msdb.dbo.backupset ON msdb.dbo.backupset.media_set_id=msdb.dbo.backupmediafamily.media_set_id")
         .Append(" WHERE msdb.dbo.backupset.database_name=@database_name AND (NOT msdb.dbo.backupset.database_name IS NULL OR msdb.dbo.backupset.database_name=" & Atlas.Connector.Format.RealSQLEscape("") & ") AND (NOT msdb.dbo.backupset.name IS NULL OR msdb.dbo.backupset.name=" & Atlas.Connector.Format.RealSQLEscape("") & ")")
         .Append(" GROUP BY msdb.dbo.backupmediafamily.physical_device_name")
      End With

      Using da As New Microsoft.Data.SqlClient.SqlDataAdapter(SqlBuilder.ToString(), SqlConnection)
         With da
            .MissingSchemaAction = MissingSchemaAction.Add
            With .SelectCommand.Parameters
               .AddWithValue("@database_name", SqlConnection.Database)
            End With
            .Fill(Table)
         End With
      End Using

      Return Table
   End Function


   ''' <summary>
   ''' Returns the newest backup_finish_date, or DefaultValues.DateTime.Sinatra after a message when
   ''' the history is unreadable or empty.
   ''' </summary>
   Public Function GetLastBackup() As Date
      Dim Table As DataTable = GetBackups()

      If Table.Columns.Count = 0 Then
         MessageBox.Show("Fehler beim Auslesen der Datensicherungen.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
         Return Atlas.Common.DefaultValues.DateTime.Sinatra
      End If

      If Table.Rows.Count = 0 Then
         MessageBox.Show("Es sind noch keine Datensicherungen vorhanden.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
         Return Atlas.Common.DefaultValues.DateTime.Sinatra
      End If

      ' Sorting the copy by finish date again makes row zero the newest regardless of the query's
      ' order.
      Dim DefaultView As New DataView
      With DefaultView
         .Table = Table
         .Sort = "backup_finish_date DESC"
         Table = .ToTable
      End With

      Return Table.Rows(0).GetValue("backup_finish_date", Atlas.Common.DefaultValues.DateTime.Sinatra)
   End Function

   ''' <summary>
   ''' Prompts for a backup when none exists or the latest is too old; DateNow is passed in so the
   ''' caller decides the reference time.
   ''' </summary>
   Public Sub CheckBackupIsRequiered(ByVal DateNow As Date)
      Dim Table As DataTable = GetBackupFiles()
      ' A table without columns means that the list could not be read.
      If Table.Columns.Count = 0 Then Exit Sub

      ' An empty file list leads straight to the no-backup question without reading dates.
      If Table.Rows.Count = 0 Then
         AskForBackup(AskFilter.NoBackup, 0)
         Exit Sub
      End If

      ' Convert.ToInt32 rounds the day difference to the nearest integer, ties to even: 7.4 days
      ' gives 7 and no prompt, 7.6 gives 8 and a prompt naming 8 days.
      Dim DaysAgo As Integer = Convert.ToInt32((DateNow - GetLastBackup()).TotalDays)

      If DaysAgo > OutdatedAfterDays Then
         AskForBackup(AskFilter.BackupIsOutdated, DaysAgo)
      End If
   End Sub


   Private Enum AskFilter
      NoBackup = 1
      BackupIsOutdated = 2
   End Enum

   ''' <summary>
   ''' Builds the question for the given case with No as the default button; an unknown filter exits
   ''' without asking, and the result of Create is not checked.
   ''' </summary>
   Private Sub AskForBackup(ByVal AskFilter As AskFilter, ByVal DaysAgo As Long)
      Dim Result As String
      Select Case AskFilter
         Case Backup.Database.AskFilter.NoBackup
            Result = "Es wurde noch keine Datensicherung durchgeführt." & Atlas.Common.Cnst.CrLf & Atlas.Common.Cnst.CrLf & "Soll jetzt eine Datensicherung durchgeführt werden?"
         Case Backup.Database.AskFilter.BackupIsOutdated
            Result = "Es wurde seit mehr als " & DaysAgo & " Tagen keine Datensicherung durchgeführt." & Atlas.Common.Cnst.CrLf & Atlas.Common.Cnst.CrLf & "Soll jetzt eine Datensicherung durchgeführt werden?"
         Case Else
            Exit Sub
      End Select
      Select Case MessageBox.Show(Result, Functions.Atlas.GetMethodName(), MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2)
         Case DialogResult.Yes
            ' The database name becomes the Description and no BackupPath is given, so a bare name
            ' such as MyDb_Monday.bak is sent and the server chooses its folder.
            Create(New Backup.Database.Settings(SqlConnection.Database))
         Case DialogResult.No
            Exit Sub
      End Select
   End Sub


   ''' <summary>
   ''' Constant names of the msdb tables, columns and query aliases that GetBackups reads, for code
   ''' working with its result table.
   ''' </summary>
   Public NotInheritable Class ServerStructure
      Public NotInheritable Class BackupSet
         Public Const TN As String = "msdb.dbo.backupset"
         Public Const media_set_id As String = "media_set_id"
         Public Const backup_size As String = "backup_size"
         Public Const database_name As String = "database_name"
         Public Const backup_finish_date As String = "backup_finish_date"
         Public Const name As String = "name"
         Public Const description As String = "description"
         Public Const user_name As String = "user_name"
         Public Const Server As String = "Server"
         Public Const BackupSize As String = "BackupSize"
      End Class
      Public NotInheritable Class BackupMediaFamily
         Public Const TN As String = "msdb.dbo.backupmediafamily"
         Public Const media_set_id As String = "media_set_id"
         Public Const physical_device_name As String = "physical_device_name"
      End Class
   End Class


   ''' <summary>
   ''' Groups the options for Create; BackupFile is derived once here from Description, BackupPath
   ''' and the current weekday.
   ''' </summary>
   Public NotInheritable Class Settings
      Public Sub New(Optional ByVal Description As String = "", Optional ByVal BackupPath As System.IO.DirectoryInfo = Nothing, Optional AppendBackupToFile As Boolean = False, Optional ByVal Silent As Boolean = False)
         Me.Description = String.Empty
         Me.BackupPath = String.Empty
         BackupFile = String.Empty

         Me.Description = Description
         ' Without a folder BackupFile is just the name; with one it is the full path, e.g. folder
         ' D:\Backup, description Daten on a Monday gives D:\Backup\Daten_Monday.bak.
         If BackupPath Is Nothing Then
            Me.BackupPath = String.Empty
            BackupFile = GenerateDailyFile(Description).Name
         Else
            Me.BackupPath = BackupPath.FullName
            BackupFile = IO.Path.Combine(Me.BackupPath, GenerateDailyFile(Description).Name)
         End If
         Me.AppendBackupToFile = AppendBackupToFile
         Me.Silent = Silent
      End Sub

      ''' <summary>
      ''' Names the file after the current weekday, so each description has at most seven names,
      ''' each reused a week later and overwritten with INIT or appended to with NOINIT;
      ''' DayOfWeek.ToString yields English names such as Monday.
      ''' </summary>
      Public Shared Function GenerateDailyFile(ByVal Description As String) As System.IO.FileInfo
         If Description.IsEmptyOrNothing Then
            Return New System.IO.FileInfo(Date.Now.DayOfWeek.ToString & FileExtension)
         Else
            Return New System.IO.FileInfo(Description & "_" & Date.Now.DayOfWeek.ToString & FileExtension)
         End If
      End Function

      Public Property Description As String
      Public Property BackupPath As String
      Public Property BackupFile As String
      Public Property AppendBackupToFile As Boolean
      Public Property Silent As Boolean

   End Class

End Class

End Namespace
