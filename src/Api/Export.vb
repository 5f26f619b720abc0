Imports System.IO
Imports System.Xml.Serialization
Imports Atlas.FileTransfer

Namespace Api

	''' <summary>
	''' Joins the parts of the export: the lists of Api.Collections, the GetExportData tables, the
	''' key files and Api.SqlCommands, written as TransferFiles into the remote folders of
	''' Api.Configuration on the file server of the mode.
	''' </summary>
	Friend NotInheritable Class Export

		''' <summary>
		''' The profile that every query in this class reads its database from and that FileServer
		''' takes its server settings from; all export modes share it.
		''' </summary>
		Private ReadOnly Connection As SettingsClientItem

		Public Sub New(Connection As SettingsClientItem)
			Me.Connection = Connection
		End Sub

		''' <summary>The profile's document file server, or with Website its website file server.</summary>
		Public ReadOnly Property FileServer(Website As Boolean) As Atlas.FileTransfer.Connection
			Get
				With Connection
					' Both branches pass the same eight arguments in the same order, taken either
					' from the _Website properties or from the plain ones; the last argument is
					' False in both.
					Dim Server = If(Website, New Atlas.FileTransfer.Connection(.FileServerHostName_Website, .FileServerPortNumber_Website, .FileServerUserName_Website, .FileServerPassword_Website, .FileServerProtocol_Website, .FileServerFtpMode_Website, .FileServerFtpSecure_Website, False),
										New Atlas.FileTransfer.Connection(.FileServerHostName, .FileServerPortNumber, .FileServerUserName, .FileServerPassword, .FileServerProtocol, .FileServerFtpMode, .FileServerFtpSecure, False))
					' The root folder is set after the connection is built, and Upload joins it
					' with the mode's folder, so root "/" and folder "data" give "/data".
					Server.Settings.FtpRootDirectory = If(Website, .FileServerRootDirectory_Website, .FileServerRootDirectory)
					Return Server
				End With
			End Get
		End Property

		''' <summary>Runs the export of the mode and returns the remote files it wrote.</summary>
		Public Async Function RunAsync(Mode As ExportMode) As Task(Of List(Of String))
			Dim Written As New List(Of String)
			' With FTP export switched off, the empty list comes back before any data is read or
			' any server is reached.
			If Not This.Functions.ExportTo_FTP Then Return Written
			Dim Config As New Configuration(Mode)
			Using Data As New Collections(Connection)
				' A failed load also returns the empty list, and the Using still disposes the
				' loaded collections.
				If Not Await Data.GetDataAsync(Mode) Then Return Written
				Select Case Mode
					Case ExportMode.Server
						Written.AddRange(Upload(FileServer(False), Config.RemoteDirectory_Data, ServerFiles(Data)))
					Case ExportMode.Website
						' Website mode sends only two files to the website server: a data set
						' holding the usable approvals (@Verwendbar True) as table
						' tbl_gb_genehmigungen, and the key table of the farms.
						Written.AddRange(Upload(FileServer(True), Config.RemoteDirectory_Website, {DataSetFile(SelectTable(SqlCommands.SelectCommand_Website, "tbl_gb_genehmigungen", ("@Verwendbar", True))), KeyTable(Data.Betriebe)}))
					Case ExportMode.CustomerServer
						' Each farm gets its own upload over its own FtpConnection, with data
						' limited to its KundeID, so the returned list holds the paths of all
						' farms together; two farms give twice the paths of one.
						For Each Betrieb In Data.Betriebe
							Written.AddRange(Upload(Betrieb.FtpConnection, Config.RemoteDirectory_Data, CustomerFiles(Betrieb.KundeID)))
						Next
				End Select
			End Using
			' A mode not handled by the Select Case returns the list empty.
			Return Written
		End Function

		Private Function ServerFiles(Data As Collections) As IEnumerable(Of TransferFile)
			' The order of this array matters: the CSV names and the Behandlungslisten key file
			' reach the tables by index, and Tables(0) must stay the Mittel export.
			Dim Tables = {MittelCollection.GetExportData(Connection), WirkstoffMappingCollection.GetExportData(Connection), KennzeichnungMappingCollection.GetExportData(Connection, True),
						  SchutzausruestungMappingCollection.GetExportData(Connection, True), WiederbetretungsfristMappingCollection.GetExportData(Connection, True),
						  MittelWirkstoffResistenzgruppeCollection.GetExportData(Connection), Data.Duenger.Table}
			' This is the same website query as in RunAsync, but the table is named Genehmigungen
			' and it feeds a key file, not the data set.
			Dim Genehmigungen = SelectTable(SqlCommands.SelectCommand_Website, "Genehmigungen", ("@Verwendbar", True))
			' Only history rows with Sichtbar set are read, each with its category name under
			' HistorieKategorie.
			Dim Historie = SelectTable("SELECT tbl_global_historie.*, tbl_global_historie_kategorie.Kategorie AS HistorieKategorie FROM tbl_global_historie LEFT JOIN tbl_global_historie_kategorie ON tbl_global_historie_kategorie.HistorieKategorieID=tbl_global_historie.HistorieKategorieID WHERE tbl_global_historie.Sichtbar=@Sichtbar", "Historie", ("@Sichtbar", True))
			If This.Functions.RemovePDFPathFromPDFLink Then
				For Each Row As DataRow In Genehmigungen.Rows
					' Only the file name of the link is kept, so "C:\docs\x.pdf" becomes "x.pdf";
					' null links are left as they are.
					If Not Row.IsNull("PDFLink") Then Row("PDFLink") = Path.GetFileName(CStr(Row("PDFLink")))
				Next
			End If
			Dim Files As New List(Of TransferFile)
			Select Case This.Functions.DEXM
				Case DataExportMode.CSV
					' Maps each table's TableName to its CSV file name; a table whose name is
					' missing here makes the lookup below throw.
					Dim Names As New Dictionary(Of String, String) From {{Tables(0).TableName, ExportStructure.ExcelFiles.Mittel}, {Tables(1).TableName, ExportStructure.ExcelFiles.Wirkstoffe},
						{Tables(2).TableName, ExportStructure.ExcelFiles.Kennzeichnungen}, {Tables(3).TableName, ExportStructure.ExcelFiles.Schutzausruestung},
						{Tables(4).TableName, ExportStructure.ExcelFiles.Fristen}, {Tables(5).TableName, ExportStructure.ExcelFiles.Resistenzgruppen}, {Tables(6).TableName, ExportStructure.ExcelFiles.Duenger}}
					For Each Table In Tables
						' Each CSV is written into a subfolder named after the product under the
						' temp folder, then read back whole into memory.
						Dim Csv As New FileInfo(Path.Combine(Path.GetTempPath, Application.ProductName, Names(Table.TableName)))
						' A table whose conversion returns False is left out of the upload without
						' a message.
						If DataTableToCsv(Table, Csv) Then Files.Add(New TransferFile(Csv.Name, File.ReadAllBytes(Csv.FullName)))
					Next
				Case Else
					' Every other export format packs all seven tables into one XML data set file.
					Files.Add(DataSetFile(Tables))
			End Select
			Files.Add(KeyTable(Data.Betriebe))
			Files.Add(New TransferFile(ExportStructure.Files.KeyFile_Genehmigungen, KeyFiles.GenehmigungCollection.Serialize(Genehmigungen).ToArray))
			Files.Add(New TransferFile(ExportStructure.Files.KeyFile_Historie, KeyFiles.HistorieCollection.Serialize(Historie).ToArray))
			' The Behandlungslisten key file is built from Tables(0), the Mittel export, after
			' DataSetFile has copied it, so the table is still free to use.
			Files.Add(New TransferFile(ExportStructure.Files.KeyFile_Behandlungslisten, KeyFiles.BehandlungslisteCollection.Serialize(Tables(0)).ToArray))
			Return Files
		End Function

		Private Function CustomerFiles(KundeID As Integer) As IEnumerable(Of TransferFile)
			' All four queries are bound to the same KundeID, so a farm receives only its own
			' products, fertilizers, approvals and its own farm row, in one data set file.
			Return {DataSetFile(SelectTable(SqlCommands.SelectCommand_Mittel_Betrieb, "tbl_gb_mittel", ("@KundeID", KundeID)), SelectTable(SqlCommands.SelectCommand_Duenger_Betrieb, "tbl_gb_duenger", ("@KundeID", KundeID)),
								SelectTable(SqlCommands.SelectCommand_Genehmigungen_Betrieb, "tbl_gb_genehmigungen", ("@KundeID", KundeID)), SelectTable(SqlCommands.SelectCommand_Betriebe_Ftp, "tbl_gb_betrieb", ("@KundeID", KundeID)))}
		End Function

		''' <summary>The tables as the data set DS_Quartierverwaltung.xml, with its schema.</summary>
		Private Shared Function DataSetFile(ParamArray Tables As DataTable()) As TransferFile
			Using Data As New DataSet(ExportStructure.Files.DataSetName), Stream As New MemoryStream
				For Each Table In Tables
					' A DataTable can belong to only one DataSet, so copies are added and the
					' callers' tables, such as Data.Duenger.Table, stay usable.
					Data.Tables.Add(Table.Copy)
				Next
				' WriteSchema puts the schema into the XML, so column types are kept when the file
				' is read back.
				Data.WriteXml(Stream, XmlWriteMode.WriteSchema)
				Return New TransferFile(ExportStructure.Files.ExportFileName, Stream.ToArray)
			End Using
		End Function

		''' <summary>KeyTable.xml: API key, number and name of each farm.</summary>
		Private Shared Function KeyTable(Betriebe As IEnumerable(Of BetriebItem)) As TransferFile
			Using Stream As New MemoryStream
				' Only the API key, KundeID and name of each farm are written; all other farm
				' columns stay out of the key file.
				Call New XmlSerializer(GetType(List(Of KeyFiles.Customer))).Serialize(Stream, Betriebe.Select(Function(b) New KeyFiles.Customer With {.ApiKey = b.ApiKey, .KundeID = b.KundeID, .Betrieb = b.Betrieb}).ToList)
				Return New TransferFile(ExportStructure.Files.KeyFile, Stream.ToArray)
			End Using
		End Function

		''' <summary>The rows of a query with parameters, as a table of the given name.</summary>
		Private Function SelectTable(Sql As String, Name As String, ParamArray Parameters As (String, Object)()) As DataTable
			' The name given here becomes the table's element name in the data set XML.
			Dim Table As New DataTable(Name)
			' Only SQL Server and MySQL are queried; any other database type returns the named
			' table with no columns.
			Select Case Connection.DatabaseType
				Case Atlas.DatabaseType.SQLServer
					Using Adapter As New Microsoft.Data.SqlClient.SqlDataAdapter(Sql, Connection.SqlConnection)
						For Each p In Parameters : Adapter.SelectCommand.Parameters.AddWithValue(p.Item1, p.Item2) : Next
						Adapter.Fill(Table)
					End Using
				Case Atlas.DatabaseType.MySQL
					Using Adapter As New MySqlConnector.MySqlDataAdapter(Sql, Connection.MySqlConnection)
						For Each p In Parameters : Adapter.SelectCommand.Parameters.AddWithValue(p.Item1, p.Item2) : Next
						Adapter.Fill(Table)
					End Using
			End Select
			Return Table
		End Function

		''' <summary>
		''' Writes the files into the folder below the server's root. With PermitDeleteMode
		''' CompleteFolder the folder is emptied first.
		''' </summary>
		Private Shared Function Upload(Server As Atlas.FileTransfer.Connection, Folder As String, Files As IEnumerable(Of TransferFile)) As IEnumerable(Of String)
			Dim Target = WinSCP.RemotePath.Combine(Server.Settings.FtpRootDirectory, Folder)
			Using Session = Server.OpenSession()
				' With CompleteFolder the target folder is removed first, so files of an earlier
				' export that are not in this set are gone afterwards.
				If This.Functions.PDM = PermitDeleteMode.CompleteFolder Then Session.RemoveFiles(Target)
				' The folder is created again after a removal, and on the first export.
				Session.CreateDirectory(Target)
				' Files that are not IsValid are skipped.
				For Each File In Files.Where(Function(f) f.IsValid)
					Session.PutFile(File.Data, WinSCP.RemotePath.Combine(Target, File.FileName), Server.TransferOptions)
				Next
			End Using
			Return Files.Select(Function(f) WinSCP.RemotePath.Combine(Target, f.FileName)).ToList
		End Function

	End Class

End Namespace

Namespace Api

	''' <summary>The backup of the website server into the local folder of WebsiteBackupSettings.</summary>
	Friend NotInheritable Class WebsiteBackup

		''' <summary>
		''' Downloads the root folders into TmpDirectory; with Compress they are packed into ArchivFile
		''' and TmpDirectory is removed. Returns the number of files.
		''' </summary>
		Public Shared Function Run(Settings As WebsiteBackupSettings) As Integer
			' A pending cancel returns 0 before any connection is opened; it is not checked again
			' once the download has begun.
			If Settings.CancellationPending Then Return 0
			Dim Count As Integer = 0
			Using Session = Settings.Connection.OpenSession()
				For Each Folder In Settings.Lst_RootFolders
					' The counts of all root folders add up, and every root folder is written into
					' the same TmpDirectory.
					Count += Download(Session, Folder.RemoteDirectory, Settings.TmpDirectory.FullName)
				Next
			End Using
			If Settings.Compress Then
				' The archive name carries the current local time down to the second.
				Settings.ArchivFile = New IO.FileInfo(IO.Path.Combine(Settings.LocalDirectory.FullName, $"Website_{Date.Now:yyyy-MM-dd_HH.mm.ss}.zip"))
				IO.Compression.ZipFile.CreateFromDirectory(Settings.TmpDirectory.FullName, Settings.ArchivFile.FullName)
				' The temp folder is deleted only after it has been zipped; without Compress the
				' downloaded files stay in TmpDirectory.
				Settings.TmpDirectory.Delete(True)
			End If
			Return Count
		End Function

		Private Shared Function Download(Session As WinSCP.Session, Remote As String, Local As String) As Integer
			Dim Count As Integer = 0
			' Creating the folder before listing means that empty remote folders are mirrored
			' locally as well.
			IO.Directory.CreateDirectory(Local)
			For Each Item In Session.ListDirectory(Remote)
				If Item.IsDirectory Then
					' Subfolders are walked depth first, and only files add to the count, so a
					' folder holding two files and one subfolder with one file gives 3.
					Count += Download(Session, Item.FullName, IO.Path.Combine(Local, Item.Name))
				Else
					IO.File.WriteAllBytes(IO.Path.Combine(Local, Item.Name), Session.GetFile(Item.FullName))
					Count += 1
				End If
			Next
			Return Count
		End Function

	End Class

End Namespace
