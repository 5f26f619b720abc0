Imports System.Collections.ObjectModel
Imports System.Collections.Concurrent

''' <summary>
''' Read-only list of the conditions of the active substances (tbl_Mapping_Auflagen).
''' </summary>
Public Class AuflageMappingCollection
	Inherits ReadOnlyCollection(Of Auflage)

	Private Shared Function ListItems(Connection As Connector.Connection) As IEnumerable(Of Auflage)
		Dim Items As New ConcurrentBag(Of Auflage)
		' Without an initialized connection the list is empty; the ConcurrentBag lets
		' Parallel.ForEach add items from several threads.
		If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Return Items

		Using Data As New DataTable("Data")
			Select Case Connection.DatabaseType
				Case DatabaseType.SQLServer
					Using Adapter As New Microsoft.Data.SqlClient.SqlDataAdapter(GetSelectCommand(), Connection.SqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
						Adapter.Fill(Data)
					End Using
				Case DatabaseType.MySQL
					Using Adapter As New MySqlConnector.MySqlDataAdapter(GetSelectCommand(), Connection.MySqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
						Adapter.Fill(Data)
					End Using
				Case Else
					Return Items
			End Select

			' The message is only shown; loading goes on, and a table without columns gives no
			' rows and an empty list.
			If Not Data.Columns.Any Then MessageBox.Show("Fehler beim Laden der Daten.", Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)

			' The parallel fill does not keep the ORDER BY of the query, so the items are sorted
			' again by Auflage below.
			Parallel.ForEach(Data.Rows.Cast(Of DataRow), Sub(Row) Items.Add(New Auflage(Row)))
		End Using

		Return Items.OrderBy(Function(q) q.Auflage)
	End Function

	Private Shared Function GetSelectCommand() As String
		With New Text.StringBuilder
			.Append("SELECT ")
			.Append("tbl_Mapping_Auflagen.ID AS ID, tbl_Mapping_Auflagen.WirkstoffID AS WirkstoffID, tbl_Auflagen.AuflageID AS AuflageID, tbl_Auflagen.Auflage AS Auflage, tbl_Auflagen.Bemerkung AS Bemerkung")
			.Append(" FROM tbl_Mapping_Auflagen")
			.Append(" INNER JOIN tbl_Auflagen ON tbl_Auflagen.AuflageID=tbl_Mapping_Auflagen.AuflageID")
			.Append(" ORDER BY tbl_Auflagen.Auflage ASC")
			Return .ToString
		End With
	End Function

	Public Sub New(Connection As Connector.Connection)
		MyBase.New(ListItems(Connection).ToList)
	End Sub

	''' <summary>
	''' Empties the list that the base class wraps, so the collection is empty afterwards even
	''' though it cannot be changed any other way.
	''' </summary>
	Public Sub Clear()
		Items.Clear()
	End Sub

End Class
