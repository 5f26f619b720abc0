Imports System.Collections.ObjectModel
Imports System.Collections.Concurrent

''' <summary>
''' Read-only list of the resistance groups of the active substances, one entry for each product
''' that holds the substance (tbl_Mapping_Resistenzgruppen over tbl_Mapping_MittelWirkstoffe).
''' </summary>
Public Class ResistenzgruppeMappingCollection
	Inherits ReadOnlyCollection(Of Resistenzgruppe)

	Private Shared Function ListItems(Connection As Connector.Connection) As IEnumerable(Of Resistenzgruppe)
		Dim Items As New ConcurrentBag(Of Resistenzgruppe)
		' Without an initialized connection the list is empty; the ConcurrentBag takes additions
		' from the parallel loop.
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

			' The message is only shown; a table without columns still goes on to an empty list.
			If Not Data.Columns.Any Then MessageBox.Show("Fehler beim Laden der Daten.", Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)

			' Each item takes the row's Zulassungsnummer as its AnwendungID, with the value the
			' constructor set passed as the second argument.
			Parallel.ForEach(Data.Rows.Cast(Of DataRow), Sub(Row) Items.Add(New Resistenzgruppe(Row) With {.AnwendungID = Row.GetValue("Zulassungsnummer", .AnwendungID)}))
		End Using

		' The parallel fill loses the ORDER BY of the query, so the list is sorted again.
		Return Items.OrderBy(Function(q) q.MittelBezeichnung).ThenBy(Function(q) q.Wirkstoff).ThenBy(Function(q) q.Code)
	End Function

	Private Shared Function GetSelectCommand() As String
		With New Text.StringBuilder
			.Append("SELECT ")
			' Zulassungsnummer and Verwendbar have no alias and so keep their own column names.
			.Append("tbl_Mapping_Resistenzgruppen.ID AS ID, tbl_Mapping_Resistenzgruppen.WirkstoffID AS WirkstoffID, tbl_Wirkstoffe.Wirkstoff AS Wirkstoff, tbl_Resistenzgruppen.ResGrpID AS ResGrpID, tbl_Resistenzgruppen.Code AS Code, tbl_Resistenzgruppen.Komitee AS Komitee, tbl_Resistenzgruppen.Wirkungsweise AS Wirkungsweise, tbl_Resistenzgruppen.Bemerkung AS Bemerkung, tbl_Resistenzgruppen.Farbe AS Farbe, tbl_Resistenzgruppen.Gruppenname AS Gruppenname, tbl_Resistenzgruppen.Zusatz AS Zusatz, tbl_global_pflanzenschutzmittel.MittelID AS MittelID, tbl_global_pflanzenschutzmittel.MittelBezeichnung AS MittelBezeichnung, tbl_global_pflanzenschutzmittel.Zulassungsnummer, tbl_global_pflanzenschutzmittel.Verwendbar")
			.Append(" FROM tbl_Mapping_Resistenzgruppen")
			.Append(" INNER JOIN tbl_Resistenzgruppen ON tbl_Resistenzgruppen.ResGrpID=tbl_Mapping_Resistenzgruppen.ResGrpID")
			.Append(" INNER JOIN tbl_Wirkstoffe ON tbl_Wirkstoffe.WirkstoffID=tbl_Mapping_Resistenzgruppen.WirkstoffID")
			' This join repeats each group row once for every product that holds the substance: a
			' substance in 3 products with 2 groups gives 6 entries.
			.Append(" INNER JOIN tbl_Mapping_MittelWirkstoffe ON tbl_Mapping_MittelWirkstoffe.WirkstoffID=tbl_Mapping_Resistenzgruppen.WirkstoffID")
			.Append(" INNER JOIN tbl_global_pflanzenschutzmittel ON tbl_global_pflanzenschutzmittel.MittelID=tbl_Mapping_MittelWirkstoffe.MittelID")
			.Append(" ORDER BY tbl_global_pflanzenschutzmittel.MittelBezeichnung ASC, tbl_Wirkstoffe.Wirkstoff ASC, tbl_Resistenzgruppen.Code ASC")
			Return .ToString
		End With
	End Function

	Public Sub New(Connection As Connector.Connection)
		' The sorted sequence from ListItems is copied into the list that the base class wraps.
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
