' Stand-in for WinSCP's .NET assembly (WinSCPnet): the session types that Thebe uses. The
' transfers are real: FTP and FTPS through FluentFTP, SFTP through SSH.NET. Other protocols
' (S3, WebDAV, SCP) are not supported and say so when a session is opened.

Imports FluentFTP
Imports Renci.SshNet

Namespace WinSCP

    Public Enum Protocol
        Sftp = 0
        Scp = 1
        Ftp = 2
        Webdav = 3
        S3 = 4
    End Enum

    Public Enum FtpMode
        Passive = 0
        Active = 1
    End Enum

    Public Enum FtpSecure
        None = 0
        Implicit = 1
        Explicit = 3
    End Enum

    Public Enum OverwriteMode
        Overwrite = 0
        [Resume] = 1
        Append = 2
    End Enum

    Public Enum TransferMode
        Binary = 0
        Ascii = 1
        Automatic = 2
    End Enum

    Public NotInheritable Class TransferOptions
        Public Property OverwriteMode As OverwriteMode = OverwriteMode.Overwrite
        Public Property PreserveTimestamp As Boolean = True
        ''' <summary>FTP only: Ascii uploads with the FTP type ASCII (TYPE A), Binary and Automatic with the type binary.</summary>
        Public Property TransferMode As TransferMode = TransferMode.Binary
    End Class

    Public NotInheritable Class SessionOptions
        Public Property Protocol As Protocol = Protocol.Sftp
        Public Property HostName As String = String.Empty
        Public Property PortNumber As Integer = 0
        Public Property UserName As String = String.Empty
        Public Property Password As String = String.Empty
        Public Property FtpMode As FtpMode = FtpMode.Passive
        Public Property FtpSecure As FtpSecure = FtpSecure.None
    End Class

    Public NotInheritable Class RemoteFileInfo
        Public Property Name As String = String.Empty
        Public Property FullName As String = String.Empty
        Public Property IsDirectory As Boolean
        Public Property Length As Long
        Public Property LastWriteTime As Date
        Public Overrides Function ToString() As String
            Return FullName
        End Function
    End Class

    Public NotInheritable Class RemotePath
        Public Shared Function Combine(Path1 As String, Path2 As String) As String
            If String.IsNullOrEmpty(Path1) Then Return Path2
            If String.IsNullOrEmpty(Path2) Then Return Path1
            ' WinSCP's RemotePath.Combine returns Path2 alone when it starts with a slash, but
            ' this stub appends it to Path1, so Combine("/a", "/b") gives "/a/b".
            If Path2.StartsWith("/") Then Return Path1.TrimEnd("/"c) & Path2
            Return Path1.TrimEnd("/"c) & "/" & Path2
        End Function
    End Class

    Public NotInheritable Class SessionRemoteException
        Inherits Exception
        Public Sub New(Message As String, Optional Inner As Exception = Nothing)
            MyBase.New(Message, Inner)
        End Sub
    End Class

    ''' <summary>One connection to a file server.</summary>
    Public NotInheritable Class Session
        Implements IDisposable

        Private Ftp As FtpClient
        Private Sftp As SftpClient

        Public ReadOnly Property Opened As Boolean
            Get
                Return (Ftp IsNot Nothing AndAlso Ftp.IsConnected) OrElse (Sftp IsNot Nothing AndAlso Sftp.IsConnected)
            End Get
        End Property

        Public Sub Open(Options As SessionOptions)
            Try
                Select Case Options.Protocol
                    Case Protocol.Ftp
                        Ftp = New FtpClient(Options.HostName, Options.UserName, Options.Password, If(Options.PortNumber > 0, Options.PortNumber, 21))
                        Ftp.Config.EncryptionMode = If(Options.FtpSecure = FtpSecure.Explicit, FtpEncryptionMode.Explicit, If(Options.FtpSecure = FtpSecure.Implicit, FtpEncryptionMode.Implicit, FtpEncryptionMode.None))
                        Ftp.Config.DataConnectionType = If(Options.FtpMode = FtpMode.Active, FtpDataConnectionType.PORT, FtpDataConnectionType.PASV)
                        ' Any TLS certificate is accepted, and SFTP asks for no host key
                        ' fingerprint. WinSCP does not open a session whose host key or
                        ' certificate it cannot verify against a given fingerprint.
                        Ftp.Config.ValidateAnyCertificate = True
                        Ftp.Config.ConnectTimeout = 10000
                        Ftp.Connect()
                    Case Protocol.Sftp
                        Sftp = New SftpClient(Options.HostName, If(Options.PortNumber > 0, Options.PortNumber, 22), Options.UserName, Options.Password)
                        Sftp.Connect()
                    Case Else
                        Throw New NotSupportedException($"Protocol {Options.Protocol} is not supported.")
                End Select
            Catch ex As Exception
                Dispose()
                Throw New SessionRemoteException($"Connection failed: {ex.Message}", ex)
            End Try
        End Sub

        Public Sub CreateDirectory(Path As String)
            ' Missing parent folders are created, and an existing folder is not an error. WinSCP's
            ' CreateDirectory makes a single folder and fails if that folder already exists.
            If Ftp IsNot Nothing Then Ftp.CreateDirectory(Path, True) : Exit Sub
            Dim Current As String = String.Empty
            For Each Part In Path.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
                Current &= "/" & Part
                If Not Sftp.Exists(Current) Then Sftp.CreateDirectory(Current)
            Next
        End Sub

        ''' <summary>The entries of a remote folder, without "." and "..".</summary>
        Public Function ListDirectory(Path As String) As List(Of RemoteFileInfo)
            If Ftp IsNot Nothing Then
                Return Ftp.GetListing(Path).Select(Function(q) New RemoteFileInfo With {.Name = q.Name, .FullName = q.FullName, .IsDirectory = q.Type = FtpObjectType.Directory, .Length = q.Size, .LastWriteTime = q.Modified}).ToList
            End If
            Return Sftp.ListDirectory(Path).Where(Function(q) q.Name <> "." AndAlso q.Name <> "..").Select(Function(q) New RemoteFileInfo With {.Name = q.Name, .FullName = q.FullName, .IsDirectory = q.IsDirectory, .Length = q.Length, .LastWriteTime = q.LastWriteTime}).ToList
        End Function

        ''' <summary>Writes the bytes into a remote file, creating its folder.</summary>
        Public Sub PutFile(Data As Byte(), RemoteFile As String, Optional Options As TransferOptions = Nothing)
            ' Resume and Append both mean "skip if the file is present", and the remote folder is
            ' created before the upload. WinSCP resumes or appends in those modes and does not
            ' create missing folders.
            Dim Overwrite As Boolean = Options Is Nothing OrElse Options.OverwriteMode = OverwriteMode.Overwrite
            If Ftp IsNot Nothing Then
                Ftp.Config.UploadDataType = If(Options IsNot Nothing AndAlso Options.TransferMode = TransferMode.Ascii, FtpDataType.ASCII, FtpDataType.Binary)
                Ftp.UploadBytes(Data, RemoteFile, If(Overwrite, FtpRemoteExists.Overwrite, FtpRemoteExists.Skip), True)
                Exit Sub
            End If
            Dim Folder = RemoteFile.Substring(0, Math.Max(0, RemoteFile.LastIndexOf("/"c)))
            If Folder.Length > 0 Then CreateDirectory(Folder)
            If Not Overwrite AndAlso Sftp.Exists(RemoteFile) Then Exit Sub
            Using Stream As New IO.MemoryStream(Data)
                Sftp.UploadFile(Stream, RemoteFile, True)
            End Using
        End Sub

        ''' <summary>Reads a remote file.</summary>
        Public Function GetFile(RemoteFile As String) As Byte()
            Using Stream As New IO.MemoryStream
                If Ftp IsNot Nothing Then
                    If Not Ftp.DownloadStream(Stream, RemoteFile) Then Throw New SessionRemoteException($"File {RemoteFile} not found.")
                Else
                    Sftp.DownloadFile(RemoteFile, Stream)
                End If
                Return Stream.ToArray
            End Using
        End Function

        ''' <summary>Deletes a remote file, or a folder with all it holds.</summary>
        Public Sub RemoveFiles(Path As String)
            If Ftp IsNot Nothing Then
                If Ftp.DirectoryExists(Path) Then Ftp.DeleteDirectory(Path) Else If Ftp.FileExists(Path) Then Ftp.DeleteFile(Path)
                Exit Sub
            End If
            If Not Sftp.Exists(Path) Then Exit Sub
            If Sftp.Get(Path).IsDirectory Then
                For Each Item In ListDirectory(Path)
                    RemoveFiles(Item.FullName)
                Next
                Sftp.DeleteDirectory(Path)
            Else
                Sftp.DeleteFile(Path)
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Ftp IsNot Nothing Then Ftp.Dispose()
            If Sftp IsNot Nothing Then Sftp.Dispose()
            Ftp = Nothing
            Sftp = Nothing
        End Sub

    End Class

End Namespace
