' Loads plant-protection products from tbl_global_pflanzenschutzmittel on SQL Server or MySQL into
' a read-only list of Mittel objects and writes changes back to that table. Each constructor runs
' ListItems with its filter and keeps the filter, so Reload can later refill the same wrapped list
' with the same selection. ListItems builds its SQL through GetSelectCommand, loads four lookup
' collections once through the nested Tmp class and passes them to every Mittel built from a row.
' The write methods open the shared connection when needed and run the statement for the current
' database type. They then read the affected row back through a new collection filtered by
' MittelID and usually call Reload.
Imports System.Collections.Concurrent
Imports System.Collections.ObjectModel
Imports System.Text
Imports Atlas
Imports Atlas.Extensions
Imports Atlas.Functions
Imports Atlas.Quartier
Imports Microsoft.Data.SqlClient

''' <summary>
''' Callers see the items read-only; only Clear and Reload change them, by working on the wrapped
''' list through Items.
''' </summary>
Public Class MittelCollection
	Inherits ReadOnlyCollection(Of Mittel)
	Implements ICollectionExtension

	''' <summary>
	''' Returns the matching products as a deferred, sorted query over a local bag; every caller
	''' here turns it into a list at once. MittelID defaults to Nothing, which is 0 and means no ID
	''' filter.
	''' </summary>
	Private Shared Function ListItems(Connection As Connector.Connection, NurVerwendbar As Boolean, Optional MittelID As Integer = Nothing) As IEnumerable(Of Mittel)
		' A ConcurrentBag is used because rows are turned into Mittel objects in parallel below,
		' so the bag's order says nothing about row order.
		Dim MittelListe As New ConcurrentBag(Of Mittel)
		' A missing or uninitialized connection gives an empty result instead of an exception,
		' unlike Reload, which throws in that case.
		If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then
			Return MittelListe
		End If

		Using dt As New DataTable("Data")
			Select Case Connection.DatabaseType
				Case DatabaseType.SQLServer
					' MissingSchemaAction.Add lets Fill create the DataTable columns from the
					' result set, since dt starts without columns.
					Using da As New SqlDataAdapter(GetSelectCommand(NurVerwendbar, MittelID), Connection.SqlConnection) With {
						.MissingSchemaAction = MissingSchemaAction.Add
					}
						With da
							With .SelectCommand.Parameters

								' Parameters are added under exactly the conditions
								' GetSelectCommand uses to put the placeholders into the text;
								' changing one side without the other leaves a placeholder unbound
								' or a parameter unused.
								If NurVerwendbar Then
									.AddWithValue("@Verwendbar", True)
								End If

								' Any MittelID of 0 or less, including the default, adds no ID
								' filter, so the full (or only usable) list is loaded.
								If MittelID > 0 Then
									.AddWithValue("@MittelID", MittelID)
								End If

							End With

							.Fill(dt)

						End With

					End Using

				Case DatabaseType.MySQL
					Using da As New MySqlConnector.MySqlDataAdapter(GetSelectCommand(NurVerwendbar, MittelID), Connection.MySqlConnection) With {
						.MissingSchemaAction = MissingSchemaAction.Add
					}
						With da
							With .SelectCommand.Parameters

								If NurVerwendbar Then
									.AddWithValue("@Verwendbar", True)
								End If

								If MittelID > 0 Then
									.AddWithValue("@MittelID", MittelID)
								End If

							End With

							.Fill(dt)

						End With

					End Using

				' Any other database type yields an empty result without running a query.
				Case Else
					Return MittelListe

			End Select

			' The error is only shown; the method goes on, and a table without columns has no
			' rows, so the result is empty.
			If Not dt.Columns.Any Then
				MessageBox.Show("Fehler beim Laden der Daten.", Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
			End If

			' The four lookup collections are loaded once for all rows rather than once per row,
			' and Tmp is disposed as soon as the rows are built.
			Using Tmp As New Tmp(Connection)
				Dim Listen = Tmp.ToList
				' Rows are converted concurrently and all calls share the same four lookup lists,
				' so the Mittel constructor must only read them.
				Parallel.ForEach(dt.Rows.Cast(Of DataRow),
								 Sub(Row)
									MittelListe.Add(New Mittel(Row, Listen.Item1, Listen.Item2, Listen.Item3, Listen.Item4))
								 End Sub)
			End Using

		End Using

		' The ORDER BY from SQL is lost by the parallel loop, so the items are sorted again here,
		' by MittelBezeichnung and then AnwendungID. Null entries are dropped before sorting.
		Return MittelListe.Where(Function(q) q IsNot Nothing).OrderBy(Function(q) q.MittelBezeichnung).ThenBy(Function(q) q.AnwendungID)
	End Function

	Private Shared Function GetSelectCommand(NurVerwendbar As Boolean, MittelID As Integer) As String
		Dim StringBuilderSQL As New StringBuilder
		With StringBuilderSQL
			.Append("SELECT ")
			.Append("tbl_global_pflanzenschutzmittel.MittelID AS MittelID, tbl_global_pflanzenschutzmittel.Verwendbar AS Verwendbar, tbl_global_pflanzenschutzmittel.Typ AS Typ, tbl_global_pflanzenschutzmittel.MittelBezeichnung AS MittelBezeichnung, tbl_global_pflanzenschutzmittel.Dosierung AS Dosierung, tbl_global_pflanzenschutzmittel.Einheit AS Einheit, tbl_global_pflanzenschutzmittel.WiederbetretungsFristen AS WiederbetretungsFristen, tbl_global_pflanzenschutzmittel.Schutzausruestung AS Schutzausruestung, tbl_global_pflanzenschutzmittel.ResGr AS ResGr, tbl_global_pflanzenschutzmittel.ResistenzGruppe AS ResistenzGruppe, tbl_global_pflanzenschutzmittel.ZugelassenBis AS ZugelassenBis, tbl_global_pflanzenschutzmittel.AufbrauchIgnorieren AS AufbrauchIgnorieren, tbl_global_pflanzenschutzmittel.GenehmigungsPflichtig AS GenehmigungsPflichtig, tbl_global_pflanzenschutzmittel.BedingtGenehmigungsPflichtig AS BedingtGenehmigungsPflichtig, tbl_global_pflanzenschutzmittel.Bemerkung AS Bemerkung, tbl_global_pflanzenschutzmittel.Kosten AS Kosten, tbl_global_pflanzenschutzmittel.Wirkstoff AS Wirkstoff, tbl_global_pflanzenschutzmittel.Abstand AS Abstand, tbl_global_pflanzenschutzmittel.Einsatzgebiet AS Einsatzgebiet, tbl_global_pflanzenschutzmittel.Einsatzbereich AS Einsatzbereich, tbl_global_pflanzenschutzmittel.Anwendungstechnik AS Anwendungstechnik, tbl_global_pflanzenschutzmittel.Anwendungen_Pro_Jahr AS Anwendungen_Pro_Jahr, tbl_global_pflanzenschutzmittel.Kennzeichnung AS Kennzeichnung, tbl_global_pflanzenschutzmittel.Zulassungsnummer AS Zulassungsnummer, tbl_global_pflanzenschutzmittel.Schadorganismus AS Schadorganismus, tbl_global_pflanzenschutzmittel.AnwendungBegrenzen AS AnwendungBegrenzen, tbl_global_pflanzenschutzmittel.Max_Anwendungen AS Max_Anwendungen, tbl_global_pflanzenschutzmittel.Praeparat AS Praeparat, tbl_global_pflanzenschutzmittel.Anwendungsbedingungen AS Anwendungsbedingungen, tbl_global_pflanzenschutzmittel.Nebenwirkungen AS Nebenwirkungen, tbl_global_pflanzenschutzmittel.Text_Zusatz_1 AS Text_Zusatz_1, tbl_global_pflanzenschutzmittel.Text_Zusatz_2 AS Text_Zusatz_2, tbl_global_pflanzenschutzmittel.AufbrauchBis AS AufbrauchBis, tbl_global_pflanzenschutzmittel.Behandlungsliste AS Behandlungsliste, tbl_global_pflanzenschutzmittel.Wirkung AS Wirkung")
			.Append($" FROM tbl_global_pflanzenschutzmittel")
			' The constant WHERE 1=1 lets each optional filter below start with AND, whichever of
			' them are present.
			.Append(" WHERE 1=1")

			If NurVerwendbar Then
				.Append($" AND Verwendbar=@Verwendbar")
			End If

			If MittelID > 0 Then
				.Append($" AND MittelID=@MittelID")
			End If

			' This order matters for GetExportData, which fills the table directly; ListItems
			' sorts again after its parallel load.
			.Append($" ORDER BY MittelBezeichnung ASC, Zulassungsnummer ASC")
		End With
		Return StringBuilderSQL.ToString
	End Function

	''' <summary>
	''' Fills a table named after Tables.tbl_gb_mittel with every row and column of the select,
	''' unfiltered. Nothing passed as MittelID becomes 0, so no parameters are needed.
	''' </summary>
	Public Shared Function GetExportData(Connection As Connector.Connection) As DataTable
		Dim ExportDt As New DataTable(Tables.tbl_gb_mittel.TableName)
		' With no Case Else, any other database type returns the named table empty. Connection is
		' used without a null check here.
		Select Case Connection.DatabaseType
			Case DatabaseType.SQLServer
				Using da As New SqlDataAdapter(GetSelectCommand(False, Nothing), Connection.SqlConnection) With {
				.MissingSchemaAction = MissingSchemaAction.Add
				}
					' FillSchema gives the table the source column types; the constraints it also
					' adds are removed next, so Fill cannot be rejected by a key or unique rule
					' taken from the schema.
					da.FillSchema(ExportDt, SchemaType.Source)
					ExportDt.Constraints.Clear()
					da.Fill(ExportDt)
				End Using

			Case DatabaseType.MySQL
				Using da As New MySqlConnector.MySqlDataAdapter(GetSelectCommand(False, Nothing), Connection.MySqlConnection) With {
				.MissingSchemaAction = MissingSchemaAction.Add
				}
					da.FillSchema(ExportDt, SchemaType.Source)
					ExportDt.Constraints.Clear()
					da.Fill(ExportDt)
				End Using

		End Select

		Return ExportDt
	End Function

#Region "Eigenschaften"

	''' <summary>
	''' Filter used by the constructor and kept so Reload repeats the same selection.
	''' </summary>
	Private Property NurVerwendbar As Boolean

	''' <summary>
	''' ID filter kept for Reload; 0 means every product, a positive value a single one.
	''' </summary>
	Private Property MittelID As Integer

	''' <summary>
	''' Shared by every instance method for commands and reloads; it is set only after the base
	''' constructor has already loaded the items.
	''' </summary>
	Protected Friend Property Connection As Connector.Connection = Nothing Implements ICollectionExtension.Connection

#End Region

	''' <summary>
	''' Loads every product, usable or not; the assignments of Nothing leave the filters at False
	''' and 0.
	''' </summary>
	Public Sub New(Connection As Connector.Connection)
		MyBase.New(ListItems(Connection, False).ToList)
		Me.Connection = Connection
		NurVerwendbar = Nothing
		MittelID = Nothing
	End Sub

	Public Sub New(Connection As Connector.Connection, NurVerwendbar As Boolean)

		MyBase.New(ListItems(Connection, NurVerwendbar).ToList)
		Me.Connection = Connection
		Me.NurVerwendbar = NurVerwendbar
		MittelID = Nothing
	End Sub

	''' <summary>
	''' With a positive MittelID this holds at most one product; the write methods use it to read
	''' back a single row.
	''' </summary>
	Public Sub New(Connection As Connector.Connection, NurVerwendbar As Boolean, MittelID As Integer)
		MyBase.New(ListItems(Connection, NurVerwendbar, MittelID).ToList)
		Me.Connection = Connection
		Me.NurVerwendbar = NurVerwendbar
		Me.MittelID = MittelID
	End Sub

	''' <summary>
	''' Returns this collection's products sorted by name, after adding to each active substance
	''' further resistance groups from the mapping table. When NurVerwendbar is True, only groups
	''' marked usable are added.
	''' </summary>
	Public Function ItemsWithResGrp(NurVerwendbar As Boolean) As List(Of Mittel)
		Dim lResGrp As List(Of Resistenzgruppe) = (New ResistenzgruppeMappingCollection(Connection)).ToList
		If NurVerwendbar Then
			lResGrp.RemoveAll(Function(R) Not R.Verwendbar)
		End If

		Dim lMittel As New List(Of Mittel)
		' The new list holds the same Mittel objects as this collection, so the group changes
		' below also show in this collection's items.
		lMittel.AddRange(Me.OrderBy(Function(o) o.MittelBezeichnung))
		For Each MittelEintrag In lMittel
			For Each wstff In MittelEintrag.Wirkstoffe
				' lTmp is created once per active substance, so each substance receives only the
				' groups collected through its own entries.
				Dim lTmp As New List(Of Resistenzgruppe)
				' Each group already on the substance pulls in every mapped group with the same
				' MittelID. For example, an entry with MittelID 5 and ResGrpID 1, where the
				' mapping lists groups 1 and 2 for MittelID 5, gives lTmp groups 1 and 2.
				For Each sel In wstff.ResistenzgruppenGesamt
					lTmp.AddRange(lResGrp.Where(Function(w) w.MittelID.Equals(sel.MittelID)))
				Next

				' Only groups whose ResGrpID is not yet on the substance are added; in the example
				' above only group 2 is appended.
				wstff.ResistenzgruppenGesamt.AddRange(lTmp.Where(Function(w) Not wstff.ResistenzgruppenGesamt.Select(Function(sel) sel.ResGrpID).Contains(w.ResGrpID)))
			Next

		Next

		Return lMittel
	End Function

	Private ReadOnly Property CopyCommand As String
		Get
			Dim StringBuilderSQL As New StringBuilder
			With StringBuilderSQL
				.Append("INSERT INTO tbl_global_pflanzenschutzmittel (")
				.Append($"Verwendbar, Typ, MittelBezeichnung, Dosierung, Einheit, ZugelassenBis, AufbrauchBis, AufbrauchIgnorieren, GenehmigungsPflichtig, BedingtGenehmigungsPflichtig, Bemerkung, Kosten, Abstand, Einsatzgebiet, Einsatzbereich, Anwendungstechnik, Anwendungen_Pro_Jahr, Schadorganismus, AnwendungBegrenzen, Max_Anwendungen, Praeparat, Anwendungsbedingungen, Nebenwirkungen, Text_Zusatz_1, Text_Zusatz_2, Behandlungsliste, Kennzeichnung, Schutzausruestung, WiederbetretungsFristen, Wirkstoff, Wirkung")
				.Append(") SELECT ")
				.Append($"Verwendbar, @Typ, @MittelBezeichnung, Dosierung, Einheit, ZugelassenBis, AufbrauchBis, AufbrauchIgnorieren, GenehmigungsPflichtig, BedingtGenehmigungsPflichtig, Bemerkung, Kosten, Abstand, Einsatzgebiet, Einsatzbereich, Anwendungstechnik, Anwendungen_Pro_Jahr, Schadorganismus, AnwendungBegrenzen, Max_Anwendungen, Praeparat, Anwendungsbedingungen, Nebenwirkungen, Text_Zusatz_1, Text_Zusatz_2, Behandlungsliste, Kennzeichnung, Schutzausruestung, WiederbetretungsFristen, Wirkstoff, Wirkung")
				.Append($" FROM tbl_global_pflanzenschutzmittel")

				.Append($" WHERE MittelID=@MittelID")
			End With
			Return StringBuilderSQL.ToString
		End Get
	End Property

	Private ReadOnly Property DeleteCommand As String
		Get
			Dim StringBuilderSQL As New StringBuilder
			With StringBuilderSQL
				.Append($"DELETE FROM tbl_global_pflanzenschutzmittel")
				.Append($" WHERE MittelID=@MittelID")
			End With
			Return StringBuilderSQL.ToString
		End Get
	End Property

	''' <summary>
	''' Insert text for AddAsync. Behandlungsliste, Kennzeichnung, Schutzausruestung,
	''' WiederbetretungsFristen and Wirkstoff are not in it, so they are first written by
	''' UpdateAsync.
	''' </summary>
	Private ReadOnly Property InsertCommand As String
		Get
			Dim StringBuilderSQL As New StringBuilder
			With StringBuilderSQL
				.Append("INSERT INTO tbl_global_pflanzenschutzmittel (")
				.Append($"Verwendbar, Typ, MittelBezeichnung, Dosierung, Einheit, ZugelassenBis, AufbrauchBis, AufbrauchIgnorieren, GenehmigungsPflichtig, BedingtGenehmigungsPflichtig, Bemerkung, Kosten, Abstand, Einsatzgebiet, Einsatzbereich, Anwendungstechnik, Anwendungen_Pro_Jahr, Zulassungsnummer, Schadorganismus, AnwendungBegrenzen, Max_Anwendungen, Praeparat, Anwendungsbedingungen, Nebenwirkungen, Text_Zusatz_1, Text_Zusatz_2, Wirkung")
				.Append(") VALUES (")
				.Append($"@Verwendbar, @Typ, @MittelBezeichnung, @Dosierung, @Einheit, @ZugelassenBis, @AufbrauchBis, @AufbrauchIgnorieren, @GenehmigungsPflichtig, @BedingtGenehmigungsPflichtig, @Bemerkung, @Kosten, @Abstand, @Einsatzgebiet, @Einsatzbereich, @Anwendungstechnik, @Anwendungen_Pro_Jahr, @Zulassungsnummer, @Schadorganismus, @AnwendungBegrenzen, @Max_Anwendungen, @Praeparat, @Anwendungsbedingungen, @Nebenwirkungen, @Text_Zusatz_1, @Text_Zusatz_2, @Wirkung")
				.Append(")")
			End With
			Return StringBuilderSQL.ToString
		End Get
	End Property

	''' <summary>
	''' Overwrites every editable column of one row, including the text-serialized lists the insert
	''' leaves out; every placeholder must get a parameter in UpdateAsync.
	''' </summary>
	Private ReadOnly Property UpdateCommand As String
		Get
			Dim StringBuilderSQL As New StringBuilder
			With StringBuilderSQL
				.Append("UPDATE tbl_global_pflanzenschutzmittel SET ")
				.Append($"Verwendbar=@Verwendbar, Typ=@Typ, MittelBezeichnung=@MittelBezeichnung, Dosierung=@Dosierung, Einheit=@Einheit, ZugelassenBis=@ZugelassenBis, AufbrauchBis=@AufbrauchBis, AufbrauchIgnorieren=@AufbrauchIgnorieren, GenehmigungsPflichtig=@GenehmigungsPflichtig, BedingtGenehmigungsPflichtig=@BedingtGenehmigungsPflichtig, Bemerkung=@Bemerkung, Kosten=@Kosten, Abstand=@Abstand, Einsatzgebiet=@Einsatzgebiet, Einsatzbereich=@Einsatzbereich, Anwendungstechnik=@Anwendungstechnik, Anwendungen_Pro_Jahr=@Anwendungen_Pro_Jahr, Zulassungsnummer=@Zulassungsnummer, Schadorganismus=@Schadorganismus, AnwendungBegrenzen=@AnwendungBegrenzen, Max_Anwendungen=@Max_Anwendungen, Praeparat=@Praeparat, Anwendungsbedingungen=@Anwendungsbedingungen, Nebenwirkungen=@Nebenwirkungen, Text_Zusatz_1=@Text_Zusatz_1, Text_Zusatz_2=@Text_Zusatz_2, Behandlungsliste=@Behandlungsliste, Kennzeichnung=@Kennzeichnung, Schutzausruestung=@Schutzausruestung, WiederbetretungsFristen=@WiederbetretungsFristen, Wirkstoff=@Wirkstoff, Wirkung=@Wirkung")
				.Append($" WHERE MittelID=@MittelID")
			End With
			Return StringBuilderSQL.ToString
		End Get
	End Property

	''' <summary>
	''' Changes only the usable flag, leaving the other columns as they are.
	''' </summary>
	Private ReadOnly Property UpdateCommandVerwendbar As String
		Get
			Dim StringBuilderSQL As New StringBuilder
			With StringBuilderSQL
				.Append("UPDATE tbl_global_pflanzenschutzmittel SET ")
				.Append($"Verwendbar=@Verwendbar")
				.Append($" WHERE MittelID=@MittelID")
			End With
			Return StringBuilderSQL.ToString
		End Get
	End Property

	''' <summary>
	''' Inserts a new product, reads its generated key and returns the product as reloaded from the
	''' database. It returns Nothing for unsupported database types or when the new row cannot be
	''' read back.
	''' </summary>
	<DebuggerStepThrough()> Public Async Function AddAsync(value As Mittel) As Task(Of Mittel)
		Dim MittelID As Integer = Nothing
		Dim Resultat As Mittel = Nothing

		Select Case Connection.DatabaseType
			Case DatabaseType.SQLServer
				Using cmd As New SqlCommand(InsertCommand, Connection.SqlConnection)
					With cmd
						' The connection is opened on demand and not closed here, so later calls
						' on the same connection find it open.
						If .Connection.State <> ConnectionState.Open Then
							.Connection.Open()
						End If

						With .Parameters
							.AddWithValue("@Verwendbar", value.Verwendbar)
							' Nested values are stored in their text form: Typ as its Tag, Einheit
							' as UnitText and Wirkung as its Name.
							.AddWithValue("@Typ", value.Typ.Tag)

							.AddWithValue("@MittelBezeichnung", value.MittelBezeichnung)
							.AddWithValue("@Dosierung", value.DosierungEmpfohlen)
							.AddWithValue("@Einheit", value.Einheit.UnitText)

							.AddWithValue("@ZugelassenBis", value.ZugelassenBis)
							.AddWithValue("@AufbrauchBis", value.AufbrauchBis)
							.AddWithValue("@AufbrauchIgnorieren", value.AufbrauchIgnorieren)

							.AddWithValue("@GenehmigungsPflichtig", value.GenehmigungsPflichtig)
							.AddWithValue("@BedingtGenehmigungsPflichtig", value.BedingtGenehmigungsPflichtig)

							.AddWithValue("@Bemerkung", value.Bemerkung)
							.AddWithValue("@Kosten", value.Kosten)

							.AddWithValue("@Abstand", value.Abstand)

							.AddWithValue("@Einsatzgebiet", value.Einsatzgebiet)
							.AddWithValue("@Einsatzbereich", value.Einsatzbereich)
							.AddWithValue("@Anwendungstechnik", value.Anwendungstechnik)
							.AddWithValue("@Anwendungen_Pro_Jahr", value.Anwendungen_Pro_Jahr)

							' The Zulassungsnummer column is fed from AnwendungID, the same
							' property ListItems uses as its second sort key.
							.AddWithValue("@Zulassungsnummer", value.AnwendungID)
							.AddWithValue("@Schadorganismus", value.Schadorganismus)

							.AddWithValue("@AnwendungBegrenzen", value.AnwendungBegrenzen)
							.AddWithValue("@Max_Anwendungen", value.Max_Anwendungen)

							.AddWithValue("@Praeparat", value.Praeparat)

							.AddWithValue("@Anwendungsbedingungen", value.Anwendungsbedingungen)
							.AddWithValue("@Nebenwirkungen", value.Nebenwirkungen)
							.AddWithValue("@Text_Zusatz_1", value.Text_Zusatz_1)
							.AddWithValue("@Text_Zusatz_2", value.Text_Zusatz_2)

							.AddWithValue("@Wirkung", value.Wirkung.Name)

						End With

						Await .ExecuteNonQueryAsync
						' The same command object and open connection are reused to ask for the
						' key generated by the insert just executed.
						cmd.CommandText = GetIdentityCommand(.Connection)
						MittelID = CInt(Await .ExecuteScalarAsync)
					End With
				End Using

			Case DatabaseType.MySQL
				Using cmd As New MySqlConnector.MySqlCommand(InsertCommand, Connection.MySqlConnection)
					With cmd
						If .Connection.State <> ConnectionState.Open Then
							.Connection.Open()
						End If

						With .Parameters
							.AddWithValue("@Verwendbar", value.Verwendbar)
							.AddWithValue("@Typ", value.Typ.Tag)

							.AddWithValue("@MittelBezeichnung", value.MittelBezeichnung)
							.AddWithValue("@Dosierung", value.DosierungEmpfohlen)
							.AddWithValue("@Einheit", value.Einheit.UnitText)

							.AddWithValue("@ZugelassenBis", value.ZugelassenBis)
							.AddWithValue("@AufbrauchBis", value.AufbrauchBis)
							.AddWithValue("@AufbrauchIgnorieren", value.AufbrauchIgnorieren)

							.AddWithValue("@GenehmigungsPflichtig", value.GenehmigungsPflichtig)
							.AddWithValue("@BedingtGenehmigungsPflichtig", value.BedingtGenehmigungsPflichtig)

							.AddWithValue("@Bemerkung", value.Bemerkung)
							.AddWithValue("@Kosten", value.Kosten)

							.AddWithValue("@Abstand", value.Abstand)

							.AddWithValue("@Einsatzgebiet", value.Einsatzgebiet)
							.AddWithValue("@Einsatzbereich", value.Einsatzbereich)
							.AddWithValue("@Anwendungstechnik", value.Anwendungstechnik)
							.AddWithValue("@Anwendungen_Pro_Jahr", value.Anwendungen_Pro_Jahr)

							.AddWithValue("@Zulassungsnummer", value.AnwendungID)
							.AddWithValue("@Schadorganismus", value.Schadorganismus)

							.AddWithValue("@AnwendungBegrenzen", value.AnwendungBegrenzen)
							.AddWithValue("@Max_Anwendungen", value.Max_Anwendungen)

							.AddWithValue("@Praeparat", value.Praeparat)

							.AddWithValue("@Anwendungsbedingungen", value.Anwendungsbedingungen)
							.AddWithValue("@Nebenwirkungen", value.Nebenwirkungen)
							.AddWithValue("@Text_Zusatz_1", value.Text_Zusatz_1)
							.AddWithValue("@Text_Zusatz_2", value.Text_Zusatz_2)

							.AddWithValue("@Wirkung", value.Wirkung.Name)

						End With

						Await .ExecuteNonQueryAsync
						cmd.CommandText = GetIdentityCommand(.Connection)
						MittelID = CInt(Await .ExecuteScalarAsync)
					End With
				End Using

			Case Else
				Return Nothing

		End Select

		' A key of 0 means none was read, so nothing is looked up. Otherwise the row is fetched
		' through a one-item collection, and this collection is reloaded only when that lookup
		' succeeds.
		If MittelID > 0 Then
			Resultat = (New MittelCollection(Connection, False, MittelID)).FirstOrDefault(Function(f) f.MittelID.Equals(MittelID))
			If Resultat IsNot Nothing Then
				Reload()
			End If

		End If

		Return Resultat
	End Function

	''' <summary>
	''' Creates a database copy of an existing product and returns the copy as reloaded. For
	''' example, product 42 named "Mittel X" becomes a new row named "Mittel X_KOPIERT" whose Typ is
	''' the Tag of the Tmp type.
	''' </summary>
	<DebuggerStepThrough()> Public Async Function CopyAsync(value As Mittel) As Task(Of Mittel)
		Dim Resultat As Mittel = Nothing

		' Only stored products, with a positive key, can be copied, because the copy is selected
		' from their row.
		If value.MittelID <= 0 Then
			Return Nothing

		End If

		Dim MittelID As Integer = Nothing
		' The copy is marked with the Tmp type; if that type cannot be found, the user is told and
		' nothing is written.
		Dim TmpTyp = MittelTyp.GetByValue(MittelTypValue.Tmp)
		If TmpTyp Is Nothing Then
			MessageBox.Show("TmpTyp wurde nicht initialisiert.", Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return Nothing
		End If

		Select Case Connection.DatabaseType
			Case DatabaseType.SQLServer
				Using cmd As New SqlCommand(CopyCommand, Connection.SqlConnection)
					With cmd
						If .Connection.State <> ConnectionState.Open Then
							.Connection.Open()
						End If

						With .Parameters
							.AddWithValue("@Typ", TmpTyp.Tag)

							.AddWithValue("@MittelBezeichnung", $"{value.MittelBezeichnung}_KOPIERT")
							.AddWithValue("@MittelID", value.MittelID)

						End With

						Await .ExecuteNonQueryAsync

						cmd.CommandText = GetIdentityCommand(.Connection)
						MittelID = CInt(Await .ExecuteScalarAsync)
					End With
				End Using

			Case DatabaseType.MySQL
				Using cmd As New MySqlConnector.MySqlCommand(CopyCommand, Connection.MySqlConnection)
					With cmd
						If .Connection.State <> ConnectionState.Open Then
							.Connection.Open()
						End If

						With .Parameters
							.AddWithValue("@Typ", TmpTyp.Tag)

							.AddWithValue("@MittelBezeichnung", $"{value.MittelBezeichnung}_KOPIERT")
							.AddWithValue("@MittelID", value.MittelID)

						End With

						Await .ExecuteNonQueryAsync
						cmd.CommandText = GetIdentityCommand(.Connection)
						MittelID = CInt(Await .ExecuteScalarAsync)
					End With
				End Using

			Case Else
				Return Nothing

		End Select

		' The copy is read back by its new key; this collection is reloaded only when the copy is
		' found.
		Resultat = (New MittelCollection(Connection, False, MittelID)).FirstOrDefault(Function(f) f.MittelID.Equals(MittelID))
		If Resultat IsNot Nothing Then
			Reload()
		End If

		Return Resultat
	End Function

	''' <summary>
	''' Deletes the product's row by key. The result is True only when the product was also in this
	''' collection and DoReload is True; in every other case False is returned, even though the row
	''' has already been deleted.
	''' </summary>
	<DebuggerStepThrough()> Public Async Function DeleteAsync(value As Mittel, Optional DoReload As Boolean = True) As Task(Of Boolean)
		If value.MittelID <= 0 Then
			Return False
		End If

		Select Case Connection.DatabaseType
			Case DatabaseType.SQLServer
				Using cmd As New SqlCommand(DeleteCommand, Connection.SqlConnection)
					With cmd
						If .Connection.State <> ConnectionState.Open Then
							.Connection.Open()
						End If

						With .Parameters
							.AddWithValue("@MittelID", value.MittelID)
						End With

						Await .ExecuteNonQueryAsync
					End With
				End Using

			Case DatabaseType.MySQL
				Using cmd As New MySqlConnector.MySqlCommand(DeleteCommand, Connection.MySqlConnection)
					With cmd
						If .Connection.State <> ConnectionState.Open Then
							.Connection.Open()
						End If

						With .Parameters
							.AddWithValue("@MittelID", value.MittelID)
						End With

						Await .ExecuteNonQueryAsync
					End With
				End Using

			Case Else
				Return False

		End Select

		' This lookup runs before any reload, so it still sees the items as they were loaded,
		' including the deleted one.
		Dim Eintrag As Mittel = Me.FirstOrDefault(Function(f) f.MittelID.Equals(value.MittelID))
		If Eintrag IsNot Nothing AndAlso DoReload Then
			Reload()
			Return True
		Else
			Return False
		End If

	End Function

	''' <summary>
	''' Writes all columns of an existing product and returns it as read back from the database, or
	''' Nothing if that row is not found. This collection is reloaded in either case.
	''' </summary>
	<DebuggerStepThrough()> Public Async Function UpdateAsync(value As Mittel) As Task(Of Mittel)
		Dim Resultat As Mittel = Nothing
		If value.MittelID <= 0 Then
			Return Nothing

		End If

		Select Case Connection.DatabaseType
			Case DatabaseType.SQLServer
				Using cmd As New SqlCommand(UpdateCommand, Connection.SqlConnection)
					With cmd
						If .Connection.State <> ConnectionState.Open Then
							.Connection.Open()
						End If

						With .Parameters
							.AddWithValue("@Verwendbar", value.Verwendbar)
							.AddWithValue("@Typ", value.Typ.Tag)

							.AddWithValue("@MittelBezeichnung", value.MittelBezeichnung)
							.AddWithValue("@Dosierung", value.DosierungEmpfohlen)
							.AddWithValue("@Einheit", value.Einheit.UnitText)

							.AddWithValue("@ZugelassenBis", value.ZugelassenBis)
							.AddWithValue("@AufbrauchBis", value.AufbrauchBis)
							.AddWithValue("@AufbrauchIgnorieren", value.AufbrauchIgnorieren)

							.AddWithValue("@GenehmigungsPflichtig", value.GenehmigungsPflichtig)
							.AddWithValue("@BedingtGenehmigungsPflichtig", value.BedingtGenehmigungsPflichtig)

							.AddWithValue("@Bemerkung", value.Bemerkung)
							.AddWithValue("@Kosten", value.Kosten)

							.AddWithValue("@Abstand", value.Abstand)

							.AddWithValue("@Einsatzgebiet", value.Einsatzgebiet)
							.AddWithValue("@Einsatzbereich", value.Einsatzbereich)
							.AddWithValue("@Anwendungstechnik", value.Anwendungstechnik)
							.AddWithValue("@Anwendungen_Pro_Jahr", value.Anwendungen_Pro_Jahr)

							.AddWithValue("@Zulassungsnummer", value.AnwendungID)
							.AddWithValue("@Schadorganismus", value.Schadorganismus)

							.AddWithValue("@AnwendungBegrenzen", value.AnwendungBegrenzen)
							.AddWithValue("@Max_Anwendungen", value.Max_Anwendungen)

							.AddWithValue("@Praeparat", value.Praeparat)

							.AddWithValue("@Anwendungsbedingungen", value.Anwendungsbedingungen)
							.AddWithValue("@Nebenwirkungen", value.Nebenwirkungen)
							.AddWithValue("@Text_Zusatz_1", value.Text_Zusatz_1)
							.AddWithValue("@Text_Zusatz_2", value.Text_Zusatz_2)

							' The lists of markings, protective equipment, re-entry periods and
							' active substances are written as the text properties of value, not
							' as separate mapping rows.
							.AddWithValue("@Behandlungsliste", value.Behandlungsliste)
							.AddWithValue("@Kennzeichnung", value.KennzeichnungenTxt)
							.AddWithValue("@Schutzausruestung", value.SchutzausruestungTxt)
							.AddWithValue("@WiederbetretungsFristen", value.WiederbetretungsfristenTxt)
							.AddWithValue("@Wirkstoff", value.WirkstoffeTxt)

							.AddWithValue("@Wirkung", value.Wirkung.Name)

							.AddWithValue("@MittelID", value.MittelID)

						End With

						Await .ExecuteNonQueryAsync
					End With
				End Using

			Case DatabaseType.MySQL
				Using cmd As New MySqlConnector.MySqlCommand(UpdateCommand, Connection.MySqlConnection)
					With cmd
						If .Connection.State <> ConnectionState.Open Then
							.Connection.Open()
						End If

						With .Parameters
							.AddWithValue("@Verwendbar", value.Verwendbar)
							.AddWithValue("@Typ", value.Typ.Tag)

							.AddWithValue("@MittelBezeichnung", value.MittelBezeichnung)
							.AddWithValue("@Dosierung", value.DosierungEmpfohlen)
							.AddWithValue("@Einheit", value.Einheit.UnitText)

							.AddWithValue("@ZugelassenBis", value.ZugelassenBis)
							.AddWithValue("@AufbrauchBis", value.AufbrauchBis)
							.AddWithValue("@AufbrauchIgnorieren", value.AufbrauchIgnorieren)

							.AddWithValue("@GenehmigungsPflichtig", value.GenehmigungsPflichtig)
							.AddWithValue("@BedingtGenehmigungsPflichtig", value.BedingtGenehmigungsPflichtig)

							.AddWithValue("@Bemerkung", value.Bemerkung)
							.AddWithValue("@Kosten", value.Kosten)

							.AddWithValue("@Abstand", value.Abstand)

							.AddWithValue("@Einsatzgebiet", value.Einsatzgebiet)
							.AddWithValue("@Einsatzbereich", value.Einsatzbereich)
							.AddWithValue("@Anwendungstechnik", value.Anwendungstechnik)
							.AddWithValue("@Anwendungen_Pro_Jahr", value.Anwendungen_Pro_Jahr)

							.AddWithValue("@Zulassungsnummer", value.AnwendungID)
							.AddWithValue("@Schadorganismus", value.Schadorganismus)

							.AddWithValue("@AnwendungBegrenzen", value.AnwendungBegrenzen)
							.AddWithValue("@Max_Anwendungen", value.Max_Anwendungen)

							.AddWithValue("@Praeparat", value.Praeparat)

							.AddWithValue("@Anwendungsbedingungen", value.Anwendungsbedingungen)
							.AddWithValue("@Nebenwirkungen", value.Nebenwirkungen)
							.AddWithValue("@Text_Zusatz_1", value.Text_Zusatz_1)
							.AddWithValue("@Text_Zusatz_2", value.Text_Zusatz_2)

							.AddWithValue("@Behandlungsliste", value.Behandlungsliste)
							.AddWithValue("@Kennzeichnung", value.KennzeichnungenTxt)
							.AddWithValue("@Schutzausruestung", value.SchutzausruestungTxt)
							.AddWithValue("@WiederbetretungsFristen", value.WiederbetretungsfristenTxt)
							.AddWithValue("@Wirkstoff", value.WirkstoffeTxt)

							.AddWithValue("@Wirkung", value.Wirkung.Name)

							.AddWithValue("@MittelID", value.MittelID)

						End With

						Await .ExecuteNonQueryAsync
					End With
				End Using

			Case Else
				Return Nothing

		End Select

		' The read-back goes through a separate one-item collection, so the result reflects the
		' database state, including values set by the database itself.
		Resultat = (New MittelCollection(Connection, False, value.MittelID)).FirstOrDefault(Function(f) f.MittelID.Equals(value.MittelID))
		Reload()
		Return Resultat
	End Function

	''' <summary>
	''' Writes only the usable flag of an existing product, then reads it back and reloads this
	''' collection just as UpdateAsync does.
	''' </summary>
	<DebuggerStepThrough()> Public Async Function UpdateVerwendbarAsync(value As Mittel) As Task(Of Mittel)
		Dim Resultat As Mittel = Nothing
		If value.MittelID <= 0 Then
			Return Nothing

		End If

		Select Case Connection.DatabaseType
			Case DatabaseType.SQLServer
				Using cmd As New SqlCommand(UpdateCommandVerwendbar, Connection.SqlConnection)
					With cmd
						If .Connection.State <> ConnectionState.Open Then
							.Connection.Open()
						End If

						With .Parameters
							.AddWithValue("@Verwendbar", value.Verwendbar)
							.AddWithValue("@MittelID", value.MittelID)
						End With

						Await .ExecuteNonQueryAsync

					End With
				End Using

			Case DatabaseType.MySQL
				Using cmd As New MySqlConnector.MySqlCommand(UpdateCommandVerwendbar, Connection.MySqlConnection)
					With cmd
						If .Connection.State <> ConnectionState.Open Then
							.Connection.Open()
						End If

						With .Parameters
							.AddWithValue("@Verwendbar", value.Verwendbar)
							.AddWithValue("@MittelID", value.MittelID)
						End With

						Await .ExecuteNonQueryAsync

					End With
				End Using

			Case Else
				Return Nothing

		End Select

		Resultat = (New MittelCollection(Connection, False, value.MittelID)).FirstOrDefault(Function(f) f.MittelID.Equals(value.MittelID))
		Reload()
		Return Resultat
	End Function

	''' <summary>
	''' Empties the items in memory without touching the database; Reload fills them again.
	''' </summary>
	Public Sub Clear() Implements ICollectionExtension.Clear
		Me.Items.Clear()
	End Sub

	''' <summary>
	''' Refills the items from the database with the filters stored by the constructor. A collection
	''' built for one MittelID therefore never picks up products added later under other keys.
	''' </summary>
	Public Sub Reload() Implements ICollectionExtension.Reload
		' Unlike ListItems, which returns an empty result, a missing connection here raises an
		' exception so the old items are not replaced by an empty list.
		If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then
			Throw New Exception("Connection wurde nicht initialisiert.")
		End If

		Me.Items.Clear()
		' The items are cleared and re-added one by one, because the wrapped list is kept rather
		' than replaced.
		ListItems(Connection, NurVerwendbar, MittelID).ToList.ForEach(Sub(q) Me.Items.Add(q))
	End Sub

	''' <summary>
	''' Holds the four lookup collections ListItems needs while it builds Mittel objects, and
	''' empties them again when disposed.
	''' </summary>
	Public NotInheritable Class Tmp
		Implements IDisposable

#Region "Eigenschaften"

		Public ReadOnly Property Kennzeichnungen As KennzeichnungMappingCollection = Nothing
		Public ReadOnly Property Schutzausruestung As SchutzausruestungMappingCollection = Nothing
		Public ReadOnly Property WiederbetretungsFristen As WiederbetretungsfristMappingCollection = Nothing
		Public ReadOnly Property Wirkstoffe As WirkstoffMappingCollection = Nothing

#End Region

		''' <summary>
		''' Each collection is loaded from the database once, when the Tmp object is created.
		''' </summary>
		Protected Friend Sub New(Connection As Connector.Connection)
			_Kennzeichnungen = New KennzeichnungMappingCollection(Connection)
			_Schutzausruestung = New SchutzausruestungMappingCollection(Connection)
			_WiederbetretungsFristen = New WiederbetretungsfristMappingCollection(Connection)
			_Wirkstoffe = New WirkstoffMappingCollection(Connection)
		End Sub

		''' <summary>
		''' Returns the lookups as one tuple of lists in a fixed order: markings, protective
		''' equipment, re-entry periods, active substances. ListItems passes them to Mittel in this
		''' same order.
		''' </summary>
		Public Function ToList() As Tuple(Of List(Of Kennzeichnung), List(Of Schutzausruestung), List(Of Wiederbetretungsfrist), List(Of Wirkstoff))
			Return New Tuple(Of List(Of Kennzeichnung), List(Of Schutzausruestung), List(Of Wiederbetretungsfrist), List(Of Wirkstoff))(Kennzeichnungen.ToList, Schutzausruestung.ToList, WiederbetretungsFristen.ToList, Wirkstoffe.ToList)
		End Function

		''' <summary>
		''' All four collections are cleared whatever the value of disposing; disposedValue keeps a
		''' second call from clearing them again.
		''' </summary>
		Protected Sub Dispose(disposing As Boolean)
			If Not disposedValue Then
				If disposing Then
				End If

				Kennzeichnungen.Clear()
				Schutzausruestung.Clear()
				WiederbetretungsFristen.Clear()
				Wirkstoffe.Clear()
				disposedValue = True
			End If

		End Sub

#Region " IDisposable Support "

		''' <summary>
		''' Set once the lookups have been cleared, making repeated Dispose calls do nothing.
		''' </summary>
		Private disposedValue As Boolean

		''' <summary>
		''' Public entry point used when the Using block in ListItems ends.
		''' </summary>
		Public Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub

#End Region

	End Class

End Class
