' Stand-in for the maker's framework "Atlas": Atlas.FileTransfer (file-server connections and the
' choices for protocol, FTP security, FTP mode and overwrite mode) and Atlas.FileManager (remote
' folders). The transfers themselves go through the WinSCP stand-in.

Imports System.Collections.ObjectModel

Namespace Atlas.FileTransfer

    Public Enum FolderAccess
        [ReadOnly] = 0
        Full = 1
    End Enum

    ''' <summary>One choice of an enum, shown by Text and selected by ID.</summary>
    Public MustInherit Class EnumItem(Of T As Structure)
        Public ReadOnly Property ID As Integer
        Public ReadOnly Property Value As T
            Get
                Return CType([Enum].ToObject(GetType(T), ID), T)
            End Get
        End Property
        Public ReadOnly Property Text As String
            Get
                Return Value.ToString
            End Get
        End Property
        Protected Sub New(Value As T)
            ID = Convert.ToInt32(Value)
        End Sub
    End Class

    Public NotInheritable Class ProtocolItem : Inherits EnumItem(Of WinSCP.Protocol)
        Public Sub New(Value As WinSCP.Protocol)
            MyBase.New(Value)
        End Sub
    End Class

    Public NotInheritable Class FtpSecureItem : Inherits EnumItem(Of WinSCP.FtpSecure)
        Public Sub New(Value As WinSCP.FtpSecure)
            MyBase.New(Value)
        End Sub
    End Class

    Public NotInheritable Class FtpModeItem : Inherits EnumItem(Of WinSCP.FtpMode)
        Public Sub New(Value As WinSCP.FtpMode)
            MyBase.New(Value)
        End Sub
    End Class

    Public NotInheritable Class OverwriteModeItem : Inherits EnumItem(Of WinSCP.OverwriteMode)
        Public Sub New(Value As WinSCP.OverwriteMode)
            MyBase.New(Value)
        End Sub
    End Class

    Public NotInheritable Class ProtocolCollection : Inherits ReadOnlyCollection(Of ProtocolItem)
        Public Sub New()
            MyBase.New([Enum].GetValues(GetType(WinSCP.Protocol)).Cast(Of WinSCP.Protocol).Select(Function(q) New ProtocolItem(q)).ToList)
        End Sub
    End Class

    Public NotInheritable Class FtpSecureCollection : Inherits ReadOnlyCollection(Of FtpSecureItem)
        Public Sub New()
            MyBase.New([Enum].GetValues(GetType(WinSCP.FtpSecure)).Cast(Of WinSCP.FtpSecure).Select(Function(q) New FtpSecureItem(q)).ToList)
        End Sub
        Public Shared Function GetNone() As FtpSecureItem
            Return New FtpSecureItem(WinSCP.FtpSecure.None)
        End Function
    End Class

    Public NotInheritable Class FtpModeCollection : Inherits ReadOnlyCollection(Of FtpModeItem)
        Public Sub New()
            MyBase.New([Enum].GetValues(GetType(WinSCP.FtpMode)).Cast(Of WinSCP.FtpMode).Select(Function(q) New FtpModeItem(q)).ToList)
        End Sub
    End Class

    Public NotInheritable Class OverwriteModeCollection : Inherits ReadOnlyCollection(Of OverwriteModeItem)
        Public Sub New()
            MyBase.New([Enum].GetValues(GetType(WinSCP.OverwriteMode)).Cast(Of WinSCP.OverwriteMode).Select(Function(q) New OverwriteModeItem(q)).ToList)
        End Sub
    End Class

    ''' <summary>How to reach a file server.</summary>
    Public Class SessionOptions
        Public Property HostName As String = String.Empty
        Public Property PortNumber As Integer
        Public Property Protocol As WinSCP.Protocol = WinSCP.Protocol.Ftp
        Public Property UserName As String = String.Empty
        Public Property Password As String = String.Empty
        Public Property FtpMode As WinSCP.FtpMode = WinSCP.FtpMode.Passive
        Public Property FtpSecure As WinSCP.FtpSecure = WinSCP.FtpSecure.None

        Public ReadOnly Property WinSCP_SessionOptions As WinSCP.SessionOptions
            Get
                Return New WinSCP.SessionOptions With {.HostName = HostName, .PortNumber = PortNumber, .Protocol = Protocol, .UserName = UserName, .Password = Password, .FtpMode = FtpMode, .FtpSecure = FtpSecure}
            End Get
        End Property
    End Class

    Public NotInheritable Class Settings
        Public Property FtpRootDirectory As String = "/"
    End Class

    ''' <summary>Kept in a module, so that Atlas.Connector.Connection wins where both namespaces are imported.</summary>
    Public Module ConnectionTypes

        ''' <summary>A file server with its root folder and transfer options.</summary>
        Public NotInheritable Class Connection
            Inherits SessionOptions

            Public Property Settings As New Settings
            Public Property TransferOptions As New WinSCP.TransferOptions

            Public Sub New(HostName As String, PortNumber As Integer, UserName As String, Password As String, Protocol As WinSCP.Protocol, FtpMode As WinSCP.FtpMode, FtpSecure As WinSCP.FtpSecure, Debug As Boolean)
                Me.HostName = HostName : Me.PortNumber = PortNumber : Me.UserName = UserName : Me.Password = Password
                Me.Protocol = Protocol : Me.FtpMode = FtpMode : Me.FtpSecure = FtpSecure
            End Sub

            ''' <summary>An open session to this server; the caller disposes it.</summary>
            Public Function OpenSession() As WinSCP.Session
                Dim Session As New WinSCP.Session
                Session.Open(WinSCP_SessionOptions)
                Return Session
            End Function
        End Class

    End Module

End Namespace

Namespace Atlas.FileManager

    Public Module Utilities
        Public Const RemoteDirectorySeparatorChar As String = "/"
    End Module

    ''' <summary>A remote folder that the file manager offers.</summary>
    Public NotInheritable Class FolderData
        Public ReadOnly Property HostName As String
        Public ReadOnly Property Description As String
        Public ReadOnly Property RemoteDirectory As String
        Public ReadOnly Property Access As FileTransfer.FolderAccess
        Public ReadOnly Property Color As Color
        Public ReadOnly Property ID As Integer

        Public Sub New(HostName As String, Description As String, RemoteDirectory As String, Access As FileTransfer.FolderAccess, Color As Color, ID As Integer)
            Me.HostName = HostName : Me.Description = Description : Me.RemoteDirectory = RemoteDirectory
            Me.Access = Access : Me.Color = Color : Me.ID = ID
        End Sub
    End Class

End Namespace

Namespace Atlas.FileManager

    ''' <summary>
    ''' The file manager: the folders it is given, and for the chosen one its remote listing, read
    ''' through a session of the file server.
    ''' </summary>
    Public Class frm_FileManager
        Inherits Form

        Public ReadOnly lb_Folders As New ListBox With {.Name = "lb_Folders", .Dock = DockStyle.Left, .Width = 220, .DisplayMember = "Description"}
        Public ReadOnly dgv_Files As New DataGridView With {.Name = "dgv_Files", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .RowHeadersVisible = False}
        Private ReadOnly Server As FileTransfer.Connection

        Public Sub New(Server As FileTransfer.Connection, Folders As IEnumerable(Of FolderData))
            Me.Server = Server
            Text = $"Dateiserver {Server.HostName}"
            Size = New Size(1000, 600)
            KeyPreview = True
            Controls.Add(dgv_Files)
            Controls.Add(lb_Folders)
            AddHandler lb_Folders.SelectedIndexChanged, Sub() ShowFolder()
            AddHandler KeyDown, Sub(s, e) If e.KeyCode = Keys.Escape Then Close()
            lb_Folders.DataSource = Folders.ToList
        End Sub

        ''' <summary>Lists the chosen folder; a folder that is missing shows the error as its only row.</summary>
        Public Sub ShowFolder()
            Dim Folder = TryCast(lb_Folders.SelectedItem, FolderData)
            If Folder Is Nothing Then Exit Sub
            Try
                Using Session = Server.OpenSession()
                    dgv_Files.DataSource = Session.ListDirectory(Folder.RemoteDirectory)
                End Using
            Catch ex As Exception
                dgv_Files.DataSource = {New With {.Fehler = ex.Message}}.ToList
            End Try
        End Sub
    End Class

End Namespace
