Imports System.Collections.ObjectModel

''' <summary>
''' Read-only list of the approvals of one farm, each with its farm's columns and product name.
''' </summary>
Public Class GenehmigungCollection
	Inherits ReadOnlyCollection(Of GenehmigungItem)

	Private Shared Function ListItems(Connection As Connector.Connection, KundeID As Integer) As IEnumerable(Of GenehmigungItem)
		' Without an initialized connection the list is empty and no query runs.
		If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Return New List(Of GenehmigungItem)

		Using Data As New DataTable("Data")
			Select Case Connection.DatabaseType
				Case DatabaseType.SQLServer
					Using Adapter As New Microsoft.Data.SqlClient.SqlDataAdapter(GetSelectCommand(), Connection.SqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
						' Unlike BetriebCollection, KundeID is always bound, so the rows come from
						' a single farm at most.
						Adapter.SelectCommand.Parameters.AddWithValue("@KundeID", KundeID)
						Adapter.Fill(Data)
					End Using
				Case DatabaseType.MySQL
					Using Adapter As New MySqlConnector.MySqlDataAdapter(GetSelectCommand(), Connection.MySqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
						Adapter.SelectCommand.Parameters.AddWithValue("@KundeID", KundeID)
						Adapter.Fill(Data)
					End Using
				Case Else
					Return New List(Of GenehmigungItem)
			End Select

			' The message is only shown; a table without columns still goes on to an empty list.
			If Not Data.Columns.Any Then MessageBox.Show("Fehler beim Laden der Daten.", Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)

			' Items are made one by one in row order, so the ORDER BY of the query holds.
			Return Data.Rows.Cast(Of DataRow).Select(Function(Row) New GenehmigungItem(Row)).ToList
		End Using
	End Function

	Private Shared Function GetSelectCommand() As String
		With New Text.StringBuilder
			.Append("SELECT tbl_global_kunden.*, ")
			' tbl_global_kunden.* puts all farm columns into each approval row, next to the named
			' approval columns.
			.Append("tbl_global_genehmigungen.GenehmigungID AS GenehmigungID, tbl_global_genehmigungen.MittelID AS MittelID, tbl_global_pflanzenschutzmittel.MittelBezeichnung AS MittelBezeichnung, tbl_global_genehmigungen.GueltigBis AS GueltigBis, tbl_global_genehmigungen.PDFLink AS PDFLink, tbl_global_genehmigungen.FlaecheFreiland AS FlaecheFreiland, tbl_global_genehmigungen.FlaecheGewaechshaus AS FlaecheGewaechshaus, tbl_global_genehmigungen.Zusatztext AS Zusatztext, tbl_global_genehmigungen.Bemerkung AS Bemerkung, tbl_global_genehmigungen.Verwendbar AS Verwendbar, tbl_global_genehmigungen.ErstelltAm AS ErstelltAm")
			.Append(" FROM tbl_global_genehmigungen")
			' The INNER JOIN drops approvals that have no farm row; the LEFT JOIN keeps approvals
			' with no product, whose MittelBezeichnung is then null.
			.Append(" INNER JOIN tbl_global_kunden ON tbl_global_kunden.KundeID=tbl_global_genehmigungen.KundeID")
			.Append(" LEFT JOIN tbl_global_pflanzenschutzmittel ON tbl_global_pflanzenschutzmittel.MittelID=tbl_global_genehmigungen.MittelID")
			.Append(" WHERE tbl_global_genehmigungen.KundeID=@KundeID")
			.Append(" ORDER BY tbl_global_pflanzenschutzmittel.MittelBezeichnung ASC")
			Return .ToString
		End With
	End Function

	Public Sub New(Connection As Connector.Connection, KundeID As Integer)
		MyBase.New(ListItems(Connection, KundeID).ToList)
	End Sub

End Class
