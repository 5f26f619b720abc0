Imports System.Collections.ObjectModel
Imports System.Collections.Concurrent

''' <summary>
''' Read-only list of the farms (tbl_global_kunden); a KundeID above zero loads only that farm.
''' </summary>
Public Class BetriebCollection
	Inherits ReadOnlyCollection(Of BetriebItem)

	Private Shared Function ListItems(Connection As Connector.Connection, KundeID As Integer) As IEnumerable(Of BetriebItem)
		' Without an initialized connection the list is empty and no query runs.
		If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Return New List(Of BetriebItem)

		Using Data As New DataTable("Data")
			' With a KundeID of 0 or below the WHERE is left out and all farms load; with 5 only
			' the farm with KundeID 5 loads, always sorted by Betrieb.
			Dim Sql As String = "SELECT * FROM tbl_global_kunden" & If(KundeID > 0, " WHERE KundeID=@KundeID", String.Empty) & " ORDER BY Betrieb ASC"
			Select Case Connection.DatabaseType
				Case DatabaseType.SQLServer
					Using Adapter As New Microsoft.Data.SqlClient.SqlDataAdapter(Sql, Connection.SqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
						' The parameter is bound only when the WHERE clause that uses it is
						' present.
						If KundeID > 0 Then Adapter.SelectCommand.Parameters.AddWithValue("@KundeID", KundeID)
						Adapter.Fill(Data)
					End Using
				Case DatabaseType.MySQL
					Using Adapter As New MySqlConnector.MySqlDataAdapter(Sql, Connection.MySqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
						If KundeID > 0 Then Adapter.SelectCommand.Parameters.AddWithValue("@KundeID", KundeID)
						Adapter.Fill(Data)
					End Using
				Case Else
					' Any database type other than SQL Server and MySQL gives an empty list.
					Return New List(Of BetriebItem)
			End Select

			If Not Data.Columns.Any Then MessageBox.Show("Fehler beim Laden der Daten.", Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)

			' One by one on this thread: each row checks its farm name and may show a message.
			Return Data.Rows.Cast(Of DataRow).Select(Function(Row) New BetriebItem(Row)).ToList
		End Using
	End Function

	Public Sub New(Connection As Connector.Connection, Optional KundeID As Integer = 0)
		MyBase.New(ListItems(Connection, KundeID).ToList)
		' The connection is kept so that XWhere can build filtered collections on it.
		Me.Connection = Connection
	End Sub

	''' <summary>
	''' Takes items that are already loaded, so no query runs.
	''' </summary>
	Private Sub New(Connection As Connector.Connection, Items As IEnumerable(Of BetriebItem))
		MyBase.New(Items.ToList)
		Me.Connection = Connection
	End Sub

	Protected Friend Property Connection As Connector.Connection

	Public Function XWhere(predicate As Func(Of BetriebItem, Boolean)) As BetriebCollection
		' Filters the loaded farms in memory without a new query, and returns a collection on the
		' same connection that can be filtered again.
		Return New BetriebCollection(Connection, Me.Where(predicate))
	End Function

End Class
