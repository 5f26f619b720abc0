' Stand-in for the maker's framework "Atlas": Atlas.Connector, the database connection layer
' (SQL Server through Microsoft.Data.SqlClient, MySQL/MariaDB through MySqlConnector, SQLite
' through System.Data.SQLite, Access through OLEDB), SQL helpers and schema checks.

Imports System.Collections.ObjectModel

Namespace Atlas.Connector

    ''' <summary>What is needed to reach a database.</summary>
    Public Class ConnectionData
        Public Property DatabaseType As DatabaseType = DatabaseType.Unknown
        Public Property HostName As String = String.Empty
        Public Property PortNumber As Integer = 0
        Public Property InitialDatabase As String = String.Empty
        Public Property UserName As String = String.Empty
        Public Property Password As String = String.Empty

        Public Sub New(DatabaseType As DatabaseType)
            Me.DatabaseType = DatabaseType
        End Sub

        Public Sub New(DatabaseType As DatabaseType, HostName As String, PortNumber As Integer, InitialDatabase As String, UserName As String, Password As String)
            Me.New(DatabaseType)
            Me.HostName = HostName : Me.PortNumber = PortNumber : Me.InitialDatabase = InitialDatabase
            Me.UserName = UserName : Me.Password = Password
        End Sub

        ''' <summary>A database file with a password (Access).</summary>
        Public Sub New(DatabaseType As DatabaseType, FileName As String, Password As String)
            Me.New(DatabaseType)
            HostName = FileName : Me.Password = Password
        End Sub

        ''' <summary>A database file (SQLite).</summary>
        Public Sub New(DatabaseType As DatabaseType, FileName As String)
            Me.New(DatabaseType)
            HostName = FileName
        End Sub

        Public ReadOnly Property ConnectionString As String
            Get
                Select Case DatabaseType
                    Case DatabaseType.SQLServer
                        Return $"Server={HostName},{PortNumber};Database={InitialDatabase};User Id={UserName};Password={Password};TrustServerCertificate=True;Connect Timeout=5"
                    Case DatabaseType.MySQL
                        Return $"Server={HostName};Port={PortNumber};Database={InitialDatabase};User ID={UserName};Password={Password};Connection Timeout=5;Convert Zero Datetime=True"
                    Case DatabaseType.SQLite
                        Return $"Data Source={HostName}"
                    Case DatabaseType.OLEDB
                        Return $"Provider=Microsoft.ACE.OLEDB.12.0;Data Source={HostName};Jet OLEDB:Database Password={Password}"
                    Case Else
                        Return String.Empty
                End Select
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A connection built from ConnectionData. The provider connection of its database type is
    ''' created on first use and kept until Dispose.
    ''' </summary>
    Public Class Connection
        Inherits ConnectionData
        Implements IDisposable

        Private FieldDbConnection As Global.System.Data.Common.DbConnection = Nothing

        Public Sub New(Data As ConnectionData)
            MyBase.New(Data.DatabaseType, Data.HostName, Data.PortNumber, Data.InitialDatabase, Data.UserName, Data.Password)
        End Sub

        Public Sub New(DatabaseType As DatabaseType)
            MyBase.New(DatabaseType)
        End Sub

        Public ReadOnly Property ConnectionInitialized As Boolean
            Get
                Return ProviderConnection IsNot Nothing
            End Get
        End Property

        ''' <summary>The provider connection, or Nothing for an unknown type or missing host.</summary>
        Public ReadOnly Property ProviderConnection As Global.System.Data.Common.DbConnection
            Get
                If FieldDbConnection Is Nothing AndAlso Not String.IsNullOrEmpty(HostName) Then
                    Select Case DatabaseType
                        Case DatabaseType.SQLServer : FieldDbConnection = New Microsoft.Data.SqlClient.SqlConnection(ConnectionString)
                        Case DatabaseType.MySQL : FieldDbConnection = New MySqlConnector.MySqlConnection(ConnectionString)
                        Case DatabaseType.SQLite : FieldDbConnection = New System.Data.SQLite.SQLiteConnection(ConnectionString)
                        Case DatabaseType.OLEDB : FieldDbConnection = New OleDb.OleDbConnection(ConnectionString)
                    End Select
                End If
                Return FieldDbConnection
            End Get
        End Property

        Public ReadOnly Property SqlConnection As Microsoft.Data.SqlClient.SqlConnection
            Get
                Return TryCast(ProviderConnection, Microsoft.Data.SqlClient.SqlConnection)
            End Get
        End Property

        Public ReadOnly Property MySqlConnection As MySqlConnector.MySqlConnection
            Get
                Return TryCast(ProviderConnection, MySqlConnector.MySqlConnection)
            End Get
        End Property

        Public ReadOnly Property SQLiteConnection As System.Data.SQLite.SQLiteConnection
            Get
                Return TryCast(ProviderConnection, System.Data.SQLite.SQLiteConnection)
            End Get
        End Property

        Public ReadOnly Property OleDbConnection As OleDb.OleDbConnection
            Get
                Return TryCast(ProviderConnection, OleDb.OleDbConnection)
            End Get
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return If(ProviderConnection Is Nothing, ConnectionState.Closed, ProviderConnection.State)
            End Get
        End Property

        Public Sub Open()
            If State <> ConnectionState.Open Then ProviderConnection.Open()
        End Sub

        Public Async Function OpenAsync() As Task
            If State <> ConnectionState.Open Then Await ProviderConnection.OpenAsync()
        End Function

        ''' <summary>Opens the connection and returns its state; a failed login gives Broken.</summary>
        Public Function Connect() As ConnectionState
            Try
                Open()
                Return State
            Catch ex As Exception
                Return ConnectionState.Broken
            End Try
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If FieldDbConnection IsNot Nothing Then FieldDbConnection.Dispose()
            FieldDbConnection = Nothing
        End Sub

    End Class

    Public NotInheritable Class DatabaseTypeItem
        Public ReadOnly Property ID As Integer
        Public ReadOnly Property Value As DatabaseType
            Get
                Return CType(ID, DatabaseType)
            End Get
        End Property
        Public ReadOnly Property Text As String
            Get
                Select Case Value
                    Case DatabaseType.SQLServer : Return "Microsoft SQL Server"
                    Case DatabaseType.MySQL : Return "MySQL / MariaDB"
                    Case DatabaseType.OLEDB : Return "Access (OLEDB)"
                    Case DatabaseType.SQLite : Return "SQLite"
                    Case Else : Return Value.ToString
                End Select
            End Get
        End Property
        ''' <summary>True for the server databases that need port, database and login.</summary>
        Public ReadOnly Property IsSql As Boolean
            Get
                Return Value = DatabaseType.SQLServer OrElse Value = DatabaseType.MySQL
            End Get
        End Property
        Public ReadOnly Property PasswordUsable As Boolean
            Get
                Return Value <> DatabaseType.SQLite
            End Get
        End Property
        Public Sub New(Value As DatabaseType)
            ID = CInt(Value)
        End Sub
    End Class

    Public NotInheritable Class DatabaseTypeCollection
        Inherits ReadOnlyCollection(Of DatabaseTypeItem)
        Public Sub New()
            MyBase.New({DatabaseType.SQLServer, DatabaseType.MySQL, DatabaseType.OLEDB, DatabaseType.SQLite}.Select(Function(q) New DatabaseTypeItem(q)).ToList)
        End Sub
    End Class

    Public Module Format
        ''' <summary>A string as a quoted SQL literal.</summary>
        Public Function RealSQLEscape(Value As String) As String
            Return "'" & If(Value, String.Empty).Replace("'", "''") & "'"
        End Function
    End Module

    Public NotInheritable Class DbTypeItem
        Public ReadOnly Property SqlValue As String
        Public Sub New(SqlValue As String)
            Me.SqlValue = SqlValue
        End Sub
    End Class

    Public NotInheritable Class SqlDbTypeCollection
        Public Shared Function GetByValue(Value As SqlDbType) As DbTypeItem
            Return New DbTypeItem(Value.ToString.ToUpperInvariant)
        End Function
    End Class

    Public NotInheritable Class MySqlDbTypeCollection
        Public Shared Function GetByValue(Value As MySqlConnector.MySqlDbType) As DbTypeItem
            Return New DbTypeItem(Value.ToString.ToUpperInvariant)
        End Function
    End Class

End Namespace

Namespace Atlas.Connector.Schema

    ''' <summary>The tables of a SQL Server database.</summary>
    Public NotInheritable Class Sql
        Private ReadOnly Connection As Microsoft.Data.SqlClient.SqlConnection
        Private Tables As New List(Of String)

        Public Sub New(Connection As Microsoft.Data.SqlClient.SqlConnection)
            Me.Connection = Connection
            Reload()
        End Sub

        Public Sub Reload()
            If Connection.State <> ConnectionState.Open Then Connection.Open()
            Tables = Connection.GetSchema("Tables").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("TABLE_NAME"))).ToList
        End Sub

        Public Function TableExists(Name As String) As Boolean
            Return Tables.Any(Function(t) String.Equals(t, Name, StringComparison.OrdinalIgnoreCase))
        End Function
    End Class

    ''' <summary>The tables of a MySQL database.</summary>
    Public NotInheritable Class MySql
        Private ReadOnly Connection As MySqlConnector.MySqlConnection

        Public Sub New(Connection As MySqlConnector.MySqlConnection)
            Me.Connection = Connection
        End Sub

        Public Function TableExists(Name As String) As Boolean
            If Connection.State <> ConnectionState.Open Then Connection.Open()
            Using cmd As New MySqlConnector.MySqlCommand("SELECT COUNT(*) FROM information_schema.tables WHERE table_schema=DATABASE() AND table_name=@Name", Connection)
                cmd.Parameters.AddWithValue("@Name", Name)
                Return Convert.ToInt32(cmd.ExecuteScalar()) > 0
            End Using
        End Function
    End Class

End Namespace
