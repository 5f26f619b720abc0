' Collects the settings for a website backup: a connection, a compression flag and local folders.
' The constructor asks the user for a target folder. The dialog starts at the folder remembered in
' This.R if that folder still exists, or else at the desktop. The chosen folder is stored back,
' and a temporary subfolder path is derived from it.
Imports Atlas.Extensions
Imports Atlas.FileManager
Imports Atlas.FileTransfer
Imports Atlas.Functions

Friend NotInheritable Class WebsiteBackupSettings
#Region "Properties"

    ''' <summary>
    ''' This starts as True, so every early exit in the constructor, such as a missing connection or
    ''' no chosen folder, leaves the instance marked as cancelled.
    ''' </summary>
    Public ReadOnly Property CancellationPending As Boolean = True

    Public Property Connection As Connection = Nothing

    Public Property Compress As Boolean = False

    Public Property ArchivFile As IO.FileInfo = Nothing

    Public Property LocalDirectory As IO.DirectoryInfo = Nothing

    Public Property Lst_RootFolders As New List(Of FolderData)

    Public Property TmpDirectory As IO.DirectoryInfo = Nothing

#End Region

#Region "Constructors"

    Public Sub New(Connection As Connection, Optional Compress As Boolean = False)

        If Connection Is Nothing Then

            MessageBox.Show(text:="Connection wurde nicht initialisiert.",
                            caption:=GetMethodName(),
                            buttons:=MessageBoxButtons.OK,
                            icon:=MessageBoxIcon.Error)

            Exit Sub

        End If

        Me.Connection = Connection

        Me.Compress = Compress

        'Prüfen, ob zuletzt verwendeter Ordner im Register gespeichert ist und noch existiert.
        'Wenn kein Ordner im Register hinterlegt ist, Desktop als Startpunkt öffnen.

        Dim Directory = Atlas.Dialog.Open.Folder("Speicherort auswählen.",
                                                 If((This.R.LastLocalBackupDirectory IsNot Nothing AndAlso This.R.LastLocalBackupDirectory.Exists),
                                                    This.R.LastLocalBackupDirectory.FullName,
                                                    Environment.GetFolderPath(Environment.SpecialFolder.Desktop)))

        If Directory Is Nothing Then Exit Sub

        'Ermitteltes Verzeichnis im Register speichern
        This.R.LastLocalBackupDirectory = Directory

        LocalDirectory = New IO.DirectoryInfo(Directory.FullName)

        If LocalDirectory Is Nothing Then Exit Sub

        ' The random file name, minus its extension, becomes a subfolder name inside
        ' LocalDirectory. Only the DirectoryInfo is built here; nothing is created on disk.
        TmpDirectory = New IO.DirectoryInfo(IO.Path.Combine(LocalDirectory.FullName,
                                                        New IO.FileInfo(IO.Path.GetRandomFileName).NameWithoutExtension))

        _CancellationPending = False

    End Sub

#End Region

End Class
