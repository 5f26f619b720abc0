' Maps the controls of the local database settings form onto typed properties, so the rest of the
' form reads and writes settings without touching controls directly. Text setters pass values
' through SetLength(255), and port setters replace values outside 1 to 65535. Combo getters return
' Nothing when the box text is empty or the selected item does not parse. Derived properties
' combine these values: ConnectionData and DatabaseFile depend on the selected database type, and
' SessionOptions and SessionOptions_Website build transfer settings from the document and website
' groups. Getters re-read the controls on every access, and the save flag is kept in the save
' button's color rather than in a field.
Imports System.Data.OleDb
Imports System.Data.SQLite
Imports Atlas
Imports Atlas.Extensions
Imports Atlas.Extensions.Extensions_Object
Imports Atlas.Extensions.Extensions_String
Imports Atlas.FileTransfer

Partial Public Class frm_Settings_LocalDB
    Inherits System.Windows.Forms.Form

#Region "Properties"
    Private Property SettingsLoaded As Boolean

    ''' <summary>
    ''' SaveRequired keeps its state in tsb_Save.ForeColor. Setting True paints the button red and
    ''' False paints it black. The getter reads True only while the color equals Color.Red, so any
    ''' other code that recolors the button also changes this flag.
    ''' </summary>
    Private Property SaveRequired As Boolean
        Get
            Return tsb_Save.ForeColor = Color.Red
        End Get
        Set(value As Boolean)
            tsb_Save.ForeColor = If(value, Color.Red, Color.Black)
        End Set
    End Property

    Private Property FieldRestartRequired As Boolean
    ''' <summary>
    ''' The public getter and private setter wrap FieldRestartRequired, so code outside this form
    ''' can read the flag but only this class can raise or clear it.
    ''' </summary>
    Public Property RestartRequired As Boolean
        Get
            Return FieldRestartRequired
        End Get
        Private Set(value As Boolean)
            FieldRestartRequired = value
        End Set
    End Property

    Public ReadOnly Property SelectedItem As SettingsClientItem
        Get
            With cb_Settings
                ' Empty combo text returns Nothing at once, without parsing. RET starts as
                ' Nothing, so when SelectedItemTryParse leaves it unset the getter also yields
                ' Nothing.
                If .Text.Length = 0 Then Return Nothing
                Dim RET As SettingsClientItem = Nothing
                .SelectedItemTryParse(Of SettingsClientItem)(RET)
                Return RET
            End With
        End Get
    End Property

    Private Property Description As String
        Get
            Return tb_Description.Text
        End Get
        Set(value As String)
            ' Each string setter in this class runs its value through SetLength(255) before
            ' writing it to the box. The getters return the box text unchanged, so text typed by
            ' the user is not passed through this call.
            tb_Description.Text = value.SetLength(255)
        End Set
    End Property

    Private ReadOnly Property DatabaseType As Connector.DatabaseTypeItem
        Get
            With cb_DatabaseType
                ' This uses the same empty-text shortcut as SelectedItem. DatabaseFile and
                ' ConnectionData both build on this result.
                If .Text.Length = 0 Then Return Nothing
                Dim RET As Connector.DatabaseTypeItem = Nothing
                .SelectedItemTryParse(Of Connector.DatabaseTypeItem)(RET)
                Return RET
            End With
        End Get
    End Property

    Private Property HostName As String
        Get
            Return tb_HostName.Text
        End Get
        Set(value As String)
            tb_HostName.Text = value.SetLength(255)
        End Set
    End Property

    Private Property PortNumber As Integer
        Get
            ' RET begins at 0, and Integer.TryParse also leaves 0 when it fails, so empty or
            ' non-numeric text such as "abc" reads as port 0. The getter does no range check, so
            ' "70000" reads as 70000.
            Dim RET As Integer = Nothing
            Integer.TryParse(tb_PortNumber.Text, RET)
            Return RET
        End Get
        Set(value As Integer)
            ' Out-of-range values are replaced rather than clamped: 0 or 70000 are written as
            ' 1433, while 3306 is written unchanged. Or evaluates both comparisons, which has no
            ' side effect here.
            If value < 1 Or value > 65535 Then value = 1433
            tb_PortNumber.Text = value.ToString
        End Set
    End Property

    Private Property InitialDatabase As String
        Get
            Return tb_InitialDatabase.Text
        End Get
        Set(value As String)
            tb_InitialDatabase.Text = value.SetLength(255)
        End Set
    End Property

    Private Property Login As String
        Get
            Return tb_Login.Text
        End Get
        Set(value As String)
            tb_Login.Text = value.SetLength(255)
        End Set
    End Property

    Private Property LoginPassword As String
        Get
            Return tb_LoginPassword.Text
        End Get
        Set(value As String)
            tb_LoginPassword.Text = value.SetLength(255)
        End Set
    End Property

    ''' <summary>
    ''' For OLEDB and SQLite the host name box holds the database file path, so empty text gives
    ''' Nothing. DatabaseType.Value is read directly, so a database type must be selected first;
    ''' other types always give Nothing.
    ''' </summary>
    Private ReadOnly Property DatabaseFile As IO.FileInfo
        Get
            With tb_HostName
                Select Case DatabaseType.Value
                    Case Atlas.DatabaseType.OLEDB, Atlas.DatabaseType.SQLite
                        Return If(.Text.IsEmptyOrNothing, Nothing, New IO.FileInfo(.Text))
                    Case Else
                        Return Nothing
                End Select
            End With
        End Get
    End Property

    ''' <summary>
    ''' The fields passed depend on the database type. SQLServer and MySQL get host, port, database and
    ''' credentials. OLEDB gets only the path and password. SQLite gets only the path. No selection,
    ''' or any other type, gives Nothing.
    ''' </summary>
    Private ReadOnly Property ConnectionData As Connector.ConnectionData
        Get
            ' This check must come before the Select Case, because the cases read
            ' DatabaseType.Value and an empty combo makes DatabaseType Nothing.
            If DatabaseType Is Nothing Then Return Nothing
            Select Case DatabaseType.Value
                Case Atlas.DatabaseType.SQLServer, Atlas.DatabaseType.MySQL
                    Return New Connector.ConnectionData(DatabaseType.Value, HostName, PortNumber, InitialDatabase, Login, LoginPassword)
                Case Atlas.DatabaseType.OLEDB
                    Return New Connector.ConnectionData(DatabaseType.Value, HostName, LoginPassword)
                Case Atlas.DatabaseType.SQLite
                    ' SQLite gets the host name box as its only connection value, which matches
                    ' DatabaseFile treating that box as the file path for this type.
                    Return New Connector.ConnectionData(DatabaseType.Value, HostName)
                Case Else
                    Return Nothing
            End Select
        End Get
    End Property

#Region "FileServer Dokumente"
    Private Property FtpHostName As String
        Get
            Return tb_FileServer_HostName.Text
        End Get
        Set(value As String)
            tb_FileServer_HostName.Text = value.SetLength(255)
        End Set
    End Property

    Private Property FtpPortNumber As Integer
        Get
            Dim RET As Integer = Nothing
            Integer.TryParse(tb_FileServer_PortNumber.Text, RET)
            Return RET
        End Get
        Set(value As Integer)
            If value < 1 Or value > 65535 Then value = 1433
            tb_FileServer_PortNumber.Text = value.ToString
        End Set
    End Property

    Private Property FtpUserName As String
        Get
            Return tb_FileServer_UserName.Text
        End Get
        Set(value As String)
            tb_FileServer_UserName.Text = value.SetLength(255)
        End Set
    End Property

    Private Property FtpPassword As String
        Get
            Return tb_FileServer_Password.Text
        End Get
        Set(value As String)
            tb_FileServer_Password.Text = value.SetLength(255)
        End Set
    End Property

    ''' <summary>
    ''' The four combo getters in this region follow the SelectedItem pattern: empty text gives
    ''' Nothing, otherwise they give the parsed item, or Nothing when the parse does not set RET.
    ''' </summary>
    Private ReadOnly Property Protocol As ProtocolItem
        Get
            Dim RET As ProtocolItem = Nothing
            With cb_FileServer_Protocol
                If .Text.Length = 0 Then Return Nothing
                .SelectedItemTryParse(Of ProtocolItem)(RET)
            End With
            Return RET
        End Get
    End Property

    Private ReadOnly Property FtpSecure As FtpSecureItem
        Get
            Dim RET As FtpSecureItem = Nothing
            With cb_FileServer_FtpSecure
                If .Text.Length = 0 Then Return Nothing
                .SelectedItemTryParse(Of FtpSecureItem)(RET)
            End With
            Return RET
        End Get
    End Property

    Private ReadOnly Property FtpMode As FtpModeItem
        Get
            Dim RET As FtpModeItem = Nothing
            With cb_FileServer_FtpMode
                If .Text.Length = 0 Then Return Nothing
                .SelectedItemTryParse(Of FtpModeItem)(RET)
            End With
            Return RET
        End Get
    End Property

    Private ReadOnly Property OverwriteMode As OverwriteModeItem
        Get
            Dim RET As OverwriteModeItem = Nothing
            With cb_FileServer_OverwriteMode
                If .Text.Length = 0 Then Return Nothing
                .SelectedItemTryParse(Of OverwriteModeItem)(RET)
            End With
            Return RET
        End Get
    End Property

    Private ReadOnly Property SessionOptions As SessionOptions
        Get
            ' A new object is built on each access from the current box values. The initializer
            ' reads .Value of Protocol, FtpMode and FtpSecure, so those three combos must have a
            ' selection before this property is read. OverwriteMode is not part of the object.
            Return New SessionOptions With {
            .HostName = FtpHostName,
            .PortNumber = FtpPortNumber,
            .Protocol = Protocol.Value,
            .UserName = FtpUserName,
            .Password = FtpPassword,
            .FtpMode = FtpMode.Value,
            .FtpSecure = FtpSecure.Value
            }
        End Get
    End Property
#End Region

#Region "Websiten"
    Private Property FtpHostName_Website As String
        Get
            Return tb_FileServer_HostName_Website.Text
        End Get
        Set(value As String)
            tb_FileServer_HostName_Website.Text = value.SetLength(255)
        End Set
    End Property

    Private Property FtpPortNumber_Website As Integer
        Get
            Dim RET As Integer = Nothing
            Integer.TryParse(tb_FileServer_PortNumber_Website.Text, RET)
            Return RET
        End Get
        Set(value As Integer)
            If value < 1 Or value > 65535 Then value = 1433
            tb_FileServer_PortNumber_Website.Text = value.ToString
        End Set
    End Property

    Private Property FtpUserName_Website As String
        Get
            Return tb_FileServer_UserName_Website.Text
        End Get
        Set(value As String)
            tb_FileServer_UserName_Website.Text = value.SetLength(255)
        End Set
    End Property

    Private Property FtpPassword_Website As String
        Get
            Return tb_FileServer_Password_Website.Text
        End Get
        Set(value As String)
            tb_FileServer_Password_Website.Text = value.SetLength(255)
        End Set
    End Property

    Private ReadOnly Property Protocol_Website As ProtocolItem
        Get
            Dim RET As ProtocolItem = Nothing
            With cb_FileServer_Protocol_Website
                If .Text.Length = 0 Then Return Nothing
                .SelectedItemTryParse(Of ProtocolItem)(RET)
            End With
            Return RET
        End Get
    End Property

    Private ReadOnly Property FtpSecure_Website As FtpSecureItem
        Get
            Dim RET As FtpSecureItem = Nothing
            With cb_FileServer_FtpSecure_Website
                If .Text.Length = 0 Then Return Nothing
                .SelectedItemTryParse(Of FtpSecureItem)(RET)
            End With
            Return RET
        End Get
    End Property

    Private ReadOnly Property FtpMode_Website As FtpModeItem
        Get
            Dim RET As FtpModeItem = Nothing
            With cb_FileServer_FtpMode_Website
                If .Text.Length = 0 Then Return Nothing
                .SelectedItemTryParse(Of FtpModeItem)(RET)
            End With
            Return RET
        End Get
    End Property

    Private ReadOnly Property OverwriteMode_Website As OverwriteModeItem
        Get
            Dim RET As OverwriteModeItem = Nothing
            With cb_FileServer_OverwriteMode_Website
                If .Text.Length = 0 Then Return Nothing
                .SelectedItemTryParse(Of OverwriteModeItem)(RET)
            End With
            Return RET
        End Get
    End Property

    Private ReadOnly Property SessionOptions_Website As SessionOptions
        Get
            ' This mirrors SessionOptions field for field but takes every value from the _Website
            ' controls, so the two groups can hold different servers and credentials.
            Return New SessionOptions With {
            .HostName = FtpHostName_Website,
            .PortNumber = FtpPortNumber_Website,
            .Protocol = Protocol_Website.Value,
            .UserName = FtpUserName_Website,
            .Password = FtpPassword_Website,
            .FtpMode = FtpMode_Website.Value,
            .FtpSecure = FtpSecure_Website.Value
            }
        End Get
    End Property
#End Region

    Private Property SortierungDuenger As SortierungItem
        Get
            With cb_Sortierung_Duenger
                Dim RET As SortierungItem = Nothing
                ' A failed parse falls back to SortierungCollection.GetBezeichnungTyp instead of
                ' Nothing, so this getter always returns an item.
                Return If(.SelectedItemTryParse(Of SortierungItem)(RET), RET, SortierungCollection.GetBezeichnungTyp)
            End With
        End Get
        Set(value As SortierungItem)
            With cb_Sortierung_Duenger
                ' Nothing is replaced by the same default item before selecting. The item is
                ' chosen by assigning its ID to SelectedValue, which only selects an entry if the
                ' combo's value member holds matching IDs.
                .SelectedValue = If(value Is Nothing, SortierungCollection.GetBezeichnungTyp, value).ID
            End With
        End Set
    End Property

    Private Property SortierungMittel As SortierungItem
        Get
            With cb_Sortierung_Mittel
                Dim RET As SortierungItem = Nothing
                Return If(.SelectedItemTryParse(Of SortierungItem)(RET), RET, SortierungCollection.GetBezeichnungTyp)
            End With
        End Get
        Set(value As SortierungItem)
            With cb_Sortierung_Mittel
                ' The same default and ID-based selection apply to cb_Sortierung_Mittel.
                .SelectedValue = If(value Is Nothing, SortierungCollection.GetBezeichnungTyp, value).ID
            End With
        End Set
    End Property

    Private Property BS As BindingSource
    ''' <summary>
    ''' The OleDb and SQLite providers each have a separate adapter property, typed to their own
    ''' ADO.NET adapter classes.
    ''' </summary>
    Private Property DA_Oledb As OleDbDataAdapter
    Private Property DA_SQLite As SQLiteDataAdapter
    Private Property DS As DataSet
    Private Property Connection As Connector.Connection
    Private Property Table As DbConnection.LocalDb.Table
    Private Property SettingsID As Long
    Private Property DatabaseMode As DatabaseTypeMode
#End Region

End Class
