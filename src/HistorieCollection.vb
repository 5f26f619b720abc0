Imports System.Collections.ObjectModel

''' <summary>
''' Read-only list of the history entries with the name and description of their category, newest
''' first.
''' </summary>
Public Class HistorieCollection
	Inherits ReadOnlyCollection(Of HistorieItem)

	Private Shared Function ListItems(Connection As Connector.Connection) As IEnumerable(Of HistorieItem)
		' Without an initialized connection the list is empty and no query runs.
		If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Return New List(Of HistorieItem)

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
					Return New List(Of HistorieItem)
			End Select

			If Not Data.Columns.Any Then MessageBox.Show("Fehler beim Laden der Daten.", Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)

			' Items are built one by one in row order, keeping the newest-first order from the
			' query.
			Return Data.Rows.Cast(Of DataRow).Select(Function(Row) New HistorieItem(Row)).ToList
		End Using
	End Function

	Private Shared Function GetSelectCommand() As String
		With New Text.StringBuilder
			' The category's description is named KategorieBeschreibung so that it gets a column
			' name of its own in the joined rows.
			.Append("SELECT tbl_global_historie.*, tbl_global_historie_kategorie.Kategorie AS Kategorie, tbl_global_historie_kategorie.Beschreibung AS KategorieBeschreibung")
			.Append(" FROM tbl_global_historie")
			' The LEFT JOIN keeps entries without a category; for them Kategorie and
			' KategorieBeschreibung are null.
			.Append(" LEFT JOIN tbl_global_historie_kategorie ON tbl_global_historie_kategorie.HistorieKategorieID=tbl_global_historie.HistorieKategorieID")
			.Append(" ORDER BY tbl_global_historie.DatumUhrzeit DESC")
			Return .ToString
		End With
	End Function

	Public Sub New(Connection As Connector.Connection)
		MyBase.New(ListItems(Connection).ToList)
	End Sub

End Class
