Imports Atlas
Imports Atlas.Extensions
Imports LocalDb = Thebe.DbConnection.LocalDb

''' <summary>
''' One connection profile of the local database: the server database it connects to (it is that
''' connection itself) and the document and website file servers.
''' </summary>
Public Class SettingsClientItem
	Inherits Atlas.DbConnection.LocalDb.Connection

	Public Property FileServerHostName As String = String.Empty
	Public Property FileServerPortNumber As Integer = 21
	Public Property FileServerUserName As String = String.Empty
	Public Property FileServerPassword As String = String.Empty
	Public Property FileServerRootDirectory As String = "/"
	Public Property FileServerProtocol As WinSCP.Protocol = WinSCP.Protocol.Ftp
	Public Property FileServerFtpMode As WinSCP.FtpMode = WinSCP.FtpMode.Passive
	Public Property FileServerFtpSecure As WinSCP.FtpSecure = WinSCP.FtpSecure.None
	Public Property FileServerOverwriteMode As WinSCP.OverwriteMode = WinSCP.OverwriteMode.Overwrite
	Public Property FileServerHostName_Website As String = String.Empty
	Public Property FileServerPortNumber_Website As Integer = 21
	Public Property FileServerUserName_Website As String = String.Empty
	Public Property FileServerPassword_Website As String = String.Empty
	Public Property FileServerRootDirectory_Website As String = "/"
	Public Property FileServerProtocol_Website As WinSCP.Protocol = WinSCP.Protocol.Ftp
	Public Property FileServerFtpMode_Website As WinSCP.FtpMode = WinSCP.FtpMode.Passive
	Public Property FileServerFtpSecure_Website As WinSCP.FtpSecure = WinSCP.FtpSecure.None
	Public Property FileServerOverwriteMode_Website As WinSCP.OverwriteMode = WinSCP.OverwriteMode.Overwrite

	Private ReadOnly Table As LocalDb.Table
	''' <summary>The row's values of the columns that are no properties (sort order, e-mail), so that a copy keeps them.</summary>
	Private ReadOnly OtherColumns As New Dictionary(Of String, Object)

	Public Sub New(DatabaseType As DatabaseType, Table As LocalDb.Table)
		MyBase.New(DatabaseType)
		Me.Table = Table
		Description = "Neue Verbindung"
	End Sub

	''' <summary>A profile read from its row; every column of the row is a property of the same name.</summary>
	Protected Friend Sub New(Row As DataRow, Table As LocalDb.Table)
		Me.New(CType(Row.GetValue("DatabaseType", 0), DatabaseType), Table)
		SettingsID = Row.GetValue(LocalDb.Table.PrimaryKey, 0L)
		For Each Column In LocalDb.Table.Columns
			Dim Prop = GetType(SettingsClientItem).GetProperty(Column.Name)
			If Prop Is Nothing Then OtherColumns(Column.Name) = Row(Column.Name)
			If Prop Is Nothing OrElse Not Prop.CanWrite OrElse Row.IsNull(Column.Name) Then Continue For
			Dim Value = Row(Column.Name)
			Prop.SetValue(Me, If(Prop.PropertyType.IsEnum, [Enum].ToObject(Prop.PropertyType, Convert.ToInt32(Value)), Convert.ChangeType(Value, Prop.PropertyType)))
		Next
	End Sub

	''' <summary>The value of each column; for columns that are no properties, the value of the row read, else Nothing.</summary>
	Protected Friend Function ColumnValues() As IEnumerable(Of Object)
		Return LocalDb.Table.Columns.Select(Function(c)
															 Dim Value As Object = Nothing
															 Dim Prop = GetType(SettingsClientItem).GetProperty(c.Name)
															 If Prop IsNot Nothing Then Value = Prop.GetValue(Me) Else OtherColumns.TryGetValue(c.Name, Value)
															 Return If(Value IsNot Nothing AndAlso Value.GetType.IsEnum, CInt(Value), Value)
														 End Function)
	End Function

	''' <summary>Stores a copy of this profile and returns it.</summary>
	Public Function Copy(Connection As Connector.Connection) As Atlas.DbConnection.LocalDb.Connection
		Dim Collection As New SettingsClientCollection(Connection, Table)
		Dim Source = Collection.FirstOrDefault(Function(f) f.SettingsID = SettingsID)
		If Source Is Nothing Then Return Nothing
		Source.Description = $"{Source.Description} (Kopie)".SetLength(255)
		Return Collection.Add(Source)
	End Function

	Public Sub Delete(Connection As Connector.Connection)
		Connection.Open()
		Using cmd = Connection.ProviderConnection.CreateCommand()
			cmd.CommandText = $"DELETE FROM {Table.Name} WHERE {LocalDb.Table.PrimaryKey}=@SettingsID"
			Dim p = cmd.CreateParameter() : p.ParameterName = "@SettingsID" : p.Value = SettingsID : cmd.Parameters.Add(p)
			cmd.ExecuteNonQuery()
		End Using
	End Sub

	Public Overrides Function ToString() As String
		Return Description
	End Function

End Class

''' <summary>The connection profiles of the local database; the table is created when missing.</summary>
Public NotInheritable Class SettingsClientCollection
	Inherits ObjectModel.ReadOnlyCollection(Of SettingsClientItem)

	Private ReadOnly Connection As Atlas.Connector.Connection
	Private ReadOnly Table As LocalDb.Table

	Private Shared Function ListItems(Connection As Atlas.Connector.Connection, Table As LocalDb.Table) As List(Of SettingsClientItem)
		Table.Create(Connection)
		Using cmd = Connection.ProviderConnection.CreateCommand(), dt As New DataTable
			cmd.CommandText = $"SELECT * FROM {Table.Name} ORDER BY {LocalDb.Table.PrimaryKey}"
			Using Reader = cmd.ExecuteReader()
				dt.Load(Reader)
			End Using
			Return dt.Rows.Cast(Of DataRow).Select(Function(Row) New SettingsClientItem(Row, Table)).ToList
		End Using
	End Function

	Public Sub New(Connection As Atlas.Connector.Connection, Table As LocalDb.Table)
		MyBase.New(ListItems(Connection, Table))
		Me.Connection = Connection
		Me.Table = Table
	End Sub

	''' <summary>Stores the profile as a new row and returns it as read back, with its new SettingsID.</summary>
	Public Function Add(Item As SettingsClientItem) As SettingsClientItem
		Dim Names = LocalDb.Table.Columns.Select(Function(c) c.Name).ToList
		Using cmd = Connection.ProviderConnection.CreateCommand()
			cmd.CommandText = $"INSERT INTO {Table.Name} ({String.Join(", ", Names)}) VALUES ({String.Join(", ", Names.Select(Function(n) "@" & n))})"
			For Each Pair In Names.Zip(Item.ColumnValues, Function(n, v) (n, v))
				Dim p = cmd.CreateParameter() : p.ParameterName = "@" & Pair.n : p.Value = If(Pair.v, DBNull.Value) : cmd.Parameters.Add(p)
			Next
			cmd.ExecuteNonQuery()
			cmd.Parameters.Clear()
			cmd.CommandText = $"SELECT MAX({LocalDb.Table.PrimaryKey}) FROM {Table.Name}"
			Dim NewID = Convert.ToInt64(cmd.ExecuteScalar())
			Return New SettingsClientCollection(Connection, Table).FirstOrDefault(Function(f) f.SettingsID = NewID)
		End Using
	End Function

End Class
