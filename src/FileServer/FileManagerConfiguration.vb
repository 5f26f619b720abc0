' Describes the file manager's remote setup: a whitelist of file types it accepts and the folder
' entries it shows for a host. Whitelist.Items builds its list afresh on every read, drops entries
' whose Usable is False or whose type lookup fails, and sorts the rest by their FileType.
' FillFolderData and FillFolderData_Website turn a root path into an absolute remote path and
' append FolderData entries to the caller's list, creating the list when it is Nothing. The
' Descriptions constants supply the entry labels.
Imports Atlas.Dialog
Imports Atlas.Dialog.DataType_
Imports Atlas.Extensions

Namespace FileServer

	Public NotInheritable Class FileManagerConfiguration

		''' <summary>
		''' Cannot be instantiated; only the shared Items property is exposed.
		''' </summary>
		Public NotInheritable Class Whitelist

			''' <summary>
			''' Pairs a FileTypeValue with an enabled flag; the FileType itself is looked up on
			''' every read of Extension rather than stored.
			''' </summary>
			Public NotInheritable Class Item

				Private Property FieldExtension As FileTypeValue
				Public ReadOnly Property Extension As FileType
					Get
						Return FileTypeCollection.GetByValue(FieldExtension)
					End Get
				End Property

				Private Property FieldUsable As Boolean
				Public Property Usable As Boolean
					Get
						' An item counts as unusable when its value maps to no FileType or to one
						' with an empty extension; the getter then writes False into the field, so
						' the override persists for later reads.
						If Extension Is Nothing OrElse Extension.Extension.IsEmptyOrNothing Then FieldUsable = False
						Return FieldUsable
					End Get
					Set(value As Boolean)
						FieldUsable = value
					End Set
				End Property

				Public Sub New(Extension As FileTypeValue, Usable As Boolean)
					FieldExtension = Extension
					' Goes through the setter, which stores the flag unchanged; the lookup check
					' only runs in the getter.
					Me.Usable = Usable
				End Sub

			End Class

			''' <summary>
			''' A new list of new Item instances is built on every access, so edits to a returned
			''' item never reach the next call.
			''' </summary>
			Public Shared ReadOnly Property Items As IEnumerable(Of Item)
				Get
					Dim Lst As New List(Of Item)()
					With Lst
						.Add(New Item(FileTypeValue.Image_PNG, True))
						.Add(New Item(FileTypeValue.Image_Screenshot, True))
						.Add(New Item(FileTypeValue.Image_JPG, True))
						.Add(New Item(FileTypeValue.Image_GIF, True))
						' Entries passed False stay in the table but are removed by the Where
						' below; Image_Icon, Document_PDF and Document_CSV are the three such
						' entries.
						.Add(New Item(FileTypeValue.Image_Icon, False))
						.Add(New Item(FileTypeValue.Video_MPEG4, True))
						.Add(New Item(FileTypeValue.Document_PlainText, True))
						.Add(New Item(FileTypeValue.Document_XLS, True))
						.Add(New Item(FileTypeValue.Document_PDF, False))
						.Add(New Item(FileTypeValue.Document_DOC_Office97_2003, True))
						.Add(New Item(FileTypeValue.Document_XLSX, True))
						.Add(New Item(FileTypeValue.Document_DOCX, True))
						.Add(New Item(FileTypeValue.Document_ODS, True))
						.Add(New Item(FileTypeValue.Document_ODT, True))
						.Add(New Item(FileTypeValue.Document_PPTX, True))
						.Add(New Item(FileTypeValue.Document_ODP, True))
						.Add(New Item(FileTypeValue.Document_CSV, False))
						.Add(New Item(FileTypeValue.Audio_OGG, True))
						.Add(New Item(FileTypeValue.Audio_WMA, True))
						.Add(New Item(FileTypeValue.Archive_ZIP, True))
						.Add(New Item(FileTypeValue.Object_XML, True))
						.Add(New Item(FileTypeValue.Object_JSON, True))
						.Add(New Item(FileTypeValue.Desktop_Application, True))
						.Add(New Item(FileTypeValue.Link, True))
						.Add(New Item(FileTypeValue.File_Config, True))
						.Add(New Item(FileTypeValue.File_Lizenz, True))
						.Add(New Item(FileTypeValue.Scriptsprache_VisualBasic, True))
						.Add(New Item(FileTypeValue.Scriptsprache_HTML, True))
						.Add(New Item(FileTypeValue.Scriptsprache_CSS, True))
						.Add(New Item(FileTypeValue.Sourcecode_SQL, True))
					End With
					' Where reads Usable, so items without a resolvable FileType are dropped too;
					' OrderBy compares the FileType objects themselves, and because the query is
					' deferred, filtering and sorting rerun on each enumeration.
					Return Lst.Where(Function(q) q.Usable).OrderBy(Function(q) q.Extension)
				End Get
			End Property

			Private Sub New()

			End Sub

		End Class

		''' <summary>
		''' ByRef lets the method replace a Nothing list with a new one that the caller then sees;
		''' otherwise entries are appended after any already present, with no duplicate check.
		''' </summary>
		Public Shared Sub FillFolderData(ByRef Lst_FolderData As List(Of Atlas.FileManager.FolderData), ID As Integer, RootDirectory As String, HostName As String)

			If Lst_FolderData Is Nothing Then Lst_FolderData = New List(Of Atlas.FileManager.FolderData)

			' Only trailing slashes are stripped, so "/srv/app/" becomes "/srv/app", while a
			' relative "app/" becomes "app" and is then prefixed to "/app" by RemotePath.Combine.
			' A Nothing path throws here.
			RootDirectory = RootDirectory.TrimEnd("/"c)
			If Not RootDirectory.StartsWith("/") Then RootDirectory = WinSCP.RemotePath.Combine("/", RootDirectory)

			With Lst_FolderData
				' The root and the five subfolders Data, Historie, Install, PDF and Public get
				' full access, and only the website folder is read-only. Each subfolder path is
				' the normalised root combined with a name from Api.ExportStructure.Directories.
				.Add(New Atlas.FileManager.FolderData(HostName, Descriptions.Root, RootDirectory, Atlas.FileTransfer.FolderAccess.Full, Color.MediumVioletRed, 0))
				.Add(New Atlas.FileManager.FolderData(HostName, Descriptions.Data, WinSCP.RemotePath.Combine(RootDirectory, Api.ExportStructure.Directories.Data), Atlas.FileTransfer.FolderAccess.Full, Color.ForestGreen, 0))
				.Add(New Atlas.FileManager.FolderData(HostName, Descriptions.Historie, WinSCP.RemotePath.Combine(RootDirectory, Api.ExportStructure.Directories.Historie), Atlas.FileTransfer.FolderAccess.Full, Color.ForestGreen, 0))
				.Add(New Atlas.FileManager.FolderData(HostName, Descriptions.Install, WinSCP.RemotePath.Combine(RootDirectory, Api.ExportStructure.Directories.Install), Atlas.FileTransfer.FolderAccess.Full, Color.ForestGreen, 0))
				.Add(New Atlas.FileManager.FolderData(HostName, Descriptions.PDF, WinSCP.RemotePath.Combine(RootDirectory, Api.ExportStructure.Directories.PDF), Atlas.FileTransfer.FolderAccess.Full, Color.ForestGreen, 0))
				.Add(New Atlas.FileManager.FolderData(HostName, Descriptions.Public, WinSCP.RemotePath.Combine(RootDirectory, Api.ExportStructure.Directories.Public), Atlas.FileTransfer.FolderAccess.Full, Color.Orange, 0))
				.Add(New Atlas.FileManager.FolderData(HostName, Descriptions.Website, WinSCP.RemotePath.Combine(RootDirectory, Api.ExportStructure.Directories.Website), Atlas.FileTransfer.FolderAccess.ReadOnly, Color.OrangeRed, 0))
			End With

		End Sub

		''' <summary>
		''' Adds only the root entry for the website host, with the same ByRef handling of a Nothing
		''' list as FillFolderData.
		''' </summary>
		Public Shared Sub FillFolderData_Website(ByRef Lst_FolderData As List(Of Atlas.FileManager.FolderData), ID As Integer, RootDirectory As String, HostName As String)

			If Lst_FolderData Is Nothing Then Lst_FolderData = New List(Of Atlas.FileManager.FolderData)

			' Unlike FillFolderData, Trim strips slashes at both ends, so "/web/" becomes "web"
			' and the StartsWith test then fails for any non-empty result, putting back a single
			' leading slash to give "/web".
			RootDirectory = RootDirectory.Trim("/"c)
			If Not RootDirectory.StartsWith("/") Then RootDirectory = WinSCP.RemotePath.Combine("/", RootDirectory)

			With Lst_FolderData
				.Add(New Atlas.FileManager.FolderData(HostName, Descriptions.Root, RootDirectory, Atlas.FileTransfer.FolderAccess.Full, Color.MediumVioletRed, 0))
			End With

		End Sub

		''' <summary>
		''' Blocks instantiation, since every member here is shared.
		''' </summary>
		Private Sub New()

		End Sub

		''' <summary>
		''' Labels passed as the description of each FolderData entry in the fill methods.
		''' </summary>
		Public Structure Descriptions

			Public Const Root As String = "Root"
			Public Const Data As String = "Daten"
			Public Const Historie As String = "Historie"
			Public Const Install As String = "Installation"
			Public Const PDF As String = "PDF"
			Public Const [Public] As String = "Öffentlich"
			Public Const Website As String = "Webseite"

		End Structure

	End Class

End Namespace
