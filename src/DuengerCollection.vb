Imports System.Collections.ObjectModel

''' <summary>
''' Read-only list of the fertilizer rows of tbl_global_duenger; Table holds them with their
''' columns.
''' </summary>
Public Class DuengerCollection
	Inherits ReadOnlyCollection(Of DataRow)

	''' <summary>
	''' Holds the whole DataTable, columns included, whose rows make up this list, so the export can
	''' copy it as one table.
	''' </summary>
	Public ReadOnly Property Table As DataTable

	Private Shared Function GetTable(Connection As Connector.Connection) As DataTable
		' The name tbl_gb_duenger stays on the table and names it in the export data set.
		Dim Data As New DataTable("tbl_gb_duenger")
		' Without an initialized connection the table is empty and has no columns.
		If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Return Data
		Const Sql As String = "SELECT * FROM tbl_global_duenger ORDER BY DuengerBezeichnung ASC"
		Select Case Connection.DatabaseType
			Case DatabaseType.SQLServer
				Using Adapter As New Microsoft.Data.SqlClient.SqlDataAdapter(Sql, Connection.SqlConnection)
					Adapter.Fill(Data)
				End Using
			Case DatabaseType.MySQL
				Using Adapter As New MySqlConnector.MySqlDataAdapter(Sql, Connection.MySqlConnection)
					Adapter.Fill(Data)
				End Using
		End Select
		Return Data
	End Function

	Public Sub New(Connection As Connector.Connection)
		Me.New(GetTable(Connection))
	End Sub

	Private Sub New(Table As DataTable)
		' The list holds the same DataRow objects as Table.Rows.
		MyBase.New(Table.Rows.Cast(Of DataRow).ToList)
		Me.Table = Table
	End Sub

End Class
