' Loads protective-equipment mapping rows from either a SQL Server or a MySQL connection, joined
' with their equipment codes and plant-protection products, and exposes them as a read-only
' collection of Atlas.Quartier.Schutzausruestung items. GetSelectCommand builds one SQL text that
' both loaders share, adding WHERE clauses only for the filters that are active, and ListItems
' binds the matching parameters. Each constructor keeps its filter values so that Reload can run
' the same query again and refill the inner list in place. GetExportData returns the unfiltered
' rows as a DataTable instead of as items.
Imports Atlas.Extensions
Imports System.Collections.ObjectModel

Public Class SchutzausruestungMappingCollection : Inherits ReadOnlyCollection(Of Atlas.Quartier.Schutzausruestung) : Implements Atlas.ICollectionExtension

	''' <summary>
	''' Returns an empty sequence when the connection is missing, is not initialised or is of an
	''' unsupported database type. Otherwise it fills a DataTable, turns each row into an item and
	''' sorts the items by KodeID, then by MittelBezeichnung.
	''' </summary>
	Private Shared Function ListItems(
		ByVal Connection As Atlas.Connector.Connection,
		Optional ByVal NurVerwendbar As Boolean = False,
		Optional ByVal MittelID As Integer = 0
	) As IEnumerable(Of Atlas.Quartier.Schutzausruestung)

		' The bag is thread-safe because rows are added from Parallel.ForEach. It keeps no order,
		' which is why the result is sorted again below although the SQL already has ORDER BY.
		Dim ConcurrentBag As New Concurrent.ConcurrentBag(Of Atlas.Quartier.Schutzausruestung)

		If (Connection Is Nothing) OrElse (Not Connection.ConnectionInitialized) Then Return ConcurrentBag

		Using DataTable As New DataTable("Data")

			Select Case Connection.DatabaseType

				'*****MS-SQL*****
				Case Atlas.DatabaseType.SQLServer

					Using SQLDataAdapter As New Microsoft.Data.SqlClient.SqlDataAdapter(
						GetSelectCommand(NurVerwendbar, MittelID), Connection.SqlConnection
					) With {
						.MissingSchemaAction = MissingSchemaAction.Add
					}

						With SQLDataAdapter.SelectCommand.Parameters
							' Parameters are added under the same conditions GetSelectCommand uses
							' to add their placeholders, so the two must stay in step.
							If (NurVerwendbar = True) Then .AddWithValue("@Verwendbar", NurVerwendbar)
							If (MittelID > 0) Then .AddWithValue("@MittelID", MittelID)
						End With
						SQLDataAdapter.Fill(DataTable)

					End Using

					'*****MySQL*****
				Case Atlas.DatabaseType.MySQL

					Using MySQLDataAdapter As New MySqlConnector.MySqlDataAdapter(
						GetSelectCommand(NurVerwendbar, MittelID), Connection.MySqlConnection
					) With {
						.MissingSchemaAction = MissingSchemaAction.Add
					}

						With MySQLDataAdapter.SelectCommand.Parameters
							If (NurVerwendbar = True) Then .AddWithValue("@Verwendbar", NurVerwendbar)
							If (MittelID > 0) Then .AddWithValue("@MittelID", MittelID)
						End With
						MySQLDataAdapter.Fill(DataTable)

					End Using

					'*****Nicht unterstützt*****
				Case Else
					Return ConcurrentBag

			End Select

			' An empty column set means Fill produced no schema. The message is shown, but
			' processing goes on with zero rows, so the result is empty.
			If Not DataTable.Columns.Any Then _
				MessageBox.Show("Fehler beim Laden der Daten.",
								Atlas.Functions.Atlas.GetMethodName(),
								MessageBoxButtons.OK,
								MessageBoxIcon.Error)

			Parallel.ForEach(
				DataTable.Rows.Cast(Of DataRow),
				Sub(Row As DataRow)
					ConcurrentBag.Add(
						New Atlas.Quartier.Schutzausruestung(Row) With {
							.AnwendungID = Row.GetValue("Zulassungsnummer", .AnwendungID),
							.Verwendbar = Row.GetValue("Verwendbar", .Verwendbar)
						}
					)
				End Sub
			)

			' The returned query is lazy, but the bag is already filled, so enumerating it after
			' the DataTable is disposed still works. The constructors materialise it with ToList.
			Return ConcurrentBag.Where(
				Function(q) q IsNot Nothing
			).OrderBy(
				Function(q) q.KodeID
			).ThenBy(
				Function(q) q.MittelBezeichnung
			)

		End Using

	End Function

	''' <summary>
	''' With NurVerwendbar True and MittelID 5, both AND clauses follow "WHERE 1=1". With False and
	''' 0, only "WHERE 1=1" remains, which lets every optional filter begin with AND.
	''' </summary>
	Private Shared Function GetSelectCommand(ByVal NurVerwendbar As Boolean,
											 ByVal MittelID As Integer) As String

		Dim StringBuilder As New Text.StringBuilder

		With StringBuilder
			.Append("SELECT ")
			.Append("tbl_Mapping_Schutzausruestung.ID AS ID, tbl_Mapping_Schutzausruestung.SchutzID AS SchutzID, tbl_global_pflanzenschutzmittel.MittelID AS MittelID, tbl_Schutzausruestung.KodeID AS KodeID, tbl_Schutzausruestung.Schutzausruestung AS Schutzausruestung, tbl_Schutzausruestung.ZusatzText AS ZusatzText, tbl_global_pflanzenschutzmittel.MittelBezeichnung AS MittelBezeichnung, tbl_global_pflanzenschutzmittel.Zulassungsnummer, tbl_global_pflanzenschutzmittel.Verwendbar")
			.Append(" FROM tbl_Mapping_Schutzausruestung")
			.Append(" INNER JOIN tbl_Schutzausruestung ON tbl_Schutzausruestung.SchutzID=tbl_Mapping_Schutzausruestung.SchutzID")
			.Append(" INNER JOIN tbl_global_pflanzenschutzmittel ON tbl_global_pflanzenschutzmittel.MittelID=tbl_Mapping_Schutzausruestung.MittelID")
			.Append(" WHERE 1=1")
			If (NurVerwendbar = True) Then .Append(" AND tbl_global_pflanzenschutzmittel.Verwendbar=@Verwendbar")
			If (MittelID > 0) Then .Append(" AND tbl_global_pflanzenschutzmittel.MittelID=@MittelID")
			.Append(" ORDER BY tbl_Schutzausruestung.KodeID ASC, tbl_global_pflanzenschutzmittel.MittelBezeichnung ASC")
		End With

		Return StringBuilder.ToString

	End Function

	Public Shared Function GetExportData(
		Connection As Atlas.Connector.Connection,
		OnlyExportable As Boolean
		) As DataTable

		Dim DataTable As New DataTable(Atlas.Quartier.Tables.tbl_gb_schutzausruestung.TableName)

		Select Case Connection.DatabaseType

			'*****MS-SQL*****
			Case Atlas.DatabaseType.SQLServer

				Using SQLDataAdapter As New Microsoft.Data.SqlClient.SqlDataAdapter(
						GetSelectCommand(False, 0), Connection.SqlConnection
					) With {
						.MissingSchemaAction = MissingSchemaAction.Add
					}

					With SQLDataAdapter

						.FillSchema(DataTable, SchemaType.Source)
						' FillSchema copies the source's column types and constraints. The
						' constraints are cleared before Fill so that they cannot reject the
						' joined rows.
						DataTable.Constraints.Clear()
						.Fill(DataTable)

					End With

				End Using

				'*****MySQL*****
			Case Atlas.DatabaseType.MySQL

				Using MySQLDataAdapter As New MySqlConnector.MySqlDataAdapter(
					GetSelectCommand(False, 0), Connection.MySqlConnection
				) With {
					.MissingSchemaAction = MissingSchemaAction.Add
				}

					With MySQLDataAdapter

						.FillSchema(DataTable, SchemaType.Source)
						DataTable.Constraints.Clear()
						.Fill(DataTable)

					End With

				End Using

		End Select

		' Rows are turned into items only to test them, and rows whose Schutzausruestung text is
		' empty or missing are dropped. The remaining items are matched back to their rows by ID.
		If OnlyExportable Then

			Dim NewItems = DataTable.Rows.OfType(Of DataRow)().Select(
								Function(q) New Atlas.Quartier.Schutzausruestung(q) With {
									.AnwendungID = q.GetValue("Zulassungsnummer", .AnwendungID),
									.Verwendbar = q.GetValue("Verwendbar", .Verwendbar)
								}
							).Where(
								Function(NewItem) Not NewItem.Schutzausruestung.IsEmptyOrNothing
							)

			Dim JoinedItems = From NewItem In NewItems
							  Join Row As DataRow In DataTable.Rows.OfType(Of DataRow)
							  On NewItem.ID Equals Row.GetValue(Of Integer)("ID")
							  Select Row

			' Clone copies the columns and schema but no rows, and ImportRow then copies the
			' values of each kept row.
			Dim DataTableResult = DataTable.Clone

			For Each Row In JoinedItems
				DataTableResult.ImportRow(Row)
			Next

			Return DataTableResult

		End If

		Return DataTable

	End Function

	''' <summary>
	''' This filter is remembered for Reload, and a value of 0 means no product filter.
	''' </summary>
	Private Property MittelID As Integer

	Private Property NurVerwendbar As Boolean

	Public Sub New(
		ByVal Connection As Atlas.Connector.Connection
	)

		' The base list is built before these properties are set, so ListItems gets the filters as
		' arguments and does not read them from the instance.
		MyBase.New(ListItems(Connection).ToList)

		Me.Connection = Connection
		Me.NurVerwendbar = False
		Me.MittelID = 0

	End Sub

	Public Sub New(
		ByVal Connection As Atlas.Connector.Connection,
		ByVal NurVerwendbar As Boolean
	)

		MyBase.New(ListItems(Connection, NurVerwendbar).ToList)

		Me.Connection = Connection
		Me.NurVerwendbar = NurVerwendbar
		Me.MittelID = 0

	End Sub

	''' <summary>
	''' A MittelID of 0 or less adds no product filter, which gives the same list as the
	''' Connection-only overload.
	''' </summary>
	Public Sub New(
		ByVal Connection As Atlas.Connector.Connection,
		ByVal MittelID As Integer
	)

		MyBase.New(ListItems(Connection, False, MittelID).ToList)

		Me.Connection = Connection
		Me.NurVerwendbar = False
		Me.MittelID = MittelID

	End Sub

	Public Sub New(
		ByVal Connection As Atlas.Connector.Connection,
		ByVal NurVerwendbar As Boolean,
		ByVal MittelID As Integer
	)

		MyBase.New(ListItems(Connection, NurVerwendbar, MittelID).ToList)

		Me.Connection = Connection
		Me.NurVerwendbar = NurVerwendbar
		Me.MittelID = MittelID

	End Sub

	Protected Friend Property Connection As Atlas.Connector.Connection = Nothing Implements Atlas.ICollectionExtension.Connection

	''' <summary>
	''' Clear and Reload act on the protected Items list, because the ReadOnlyCollection wrapper has
	''' no public Clear or Add.
	''' </summary>
	Public Overloads Sub Clear() Implements Atlas.ICollectionExtension.Clear

		Items.Clear()

	End Sub

	Public Overloads Sub Reload() Implements Atlas.ICollectionExtension.Reload

		' Reload throws here when the connection is not usable, whereas ListItems would only
		' return nothing. Items is cleared after this check, so a failed check leaves the old
		' contents in place.
		If (Connection Is Nothing) OrElse (Not Connection.ConnectionInitialized) Then Throw New Exception("Connection wurde nicht initialisiert.")

		Items.Clear()
		' The NurVerwendbar and MittelID values given to the constructor filter the list again.
		ListItems(Connection, NurVerwendbar, MittelID).ToList.ForEach(
			Sub(q As Atlas.Quartier.Schutzausruestung)
				Items.Add(q)
			End Sub
		)

	End Sub
End Class
