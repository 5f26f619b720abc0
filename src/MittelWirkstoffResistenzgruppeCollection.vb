' Loads mapping rows that link plant protection products, active ingredients, restrictions and
' resistance groups from SQL Server or MySQL into a read-only, sorted collection, optionally for
' one MittelID. The constructor and Reload both go through ListItems, which builds the query with
' GetSelectCommand, fills a DataTable with the adapter for the connection's database type and
' turns each row into an object. Connection and ID are stored so that Reload repeats the same
' filter. GetExportData runs the same query without a filter and returns the raw table.
Imports System.Collections.Concurrent
Imports System.Collections.ObjectModel
Imports System.Data.Common
Imports System.Text
Imports Atlas
Imports Atlas.Connector
Imports Atlas.Quartier
Imports Atlas.Quartier.Extensions
Imports Microsoft.Data.SqlClient
Imports MySqlConnector
Imports Atlas.Extensions

Partial Public NotInheritable Class MittelWirkstoffResistenzgruppeCollection
    Inherits ReadOnlyCollection(Of MittelWirkstoffeResistenzgruppen)
    Implements ICollectionExtension

#Region "Properties (2)"

    ''' <summary>
    ''' Zero or less means no filter; a positive value limits the query to that MittelID. Reload
    ''' reuses it.
    ''' </summary>
    Private Property ID As Integer

    Private Property Connection As Connection Implements ICollectionExtension.Connection

#End Region

#Region "Methods (5)"

    Public Sub New(Connection As Connection, Optional ID As Integer = 0)

        ' The base constructor runs before the properties are set, so ListItems gets the arguments
        ' directly. A missing or uninitialized connection gives an empty collection here rather
        ' than an exception.
        MyBase.New(ListItems(Connection, ID).ToList)
        Me.Connection = Connection
        Me.ID = ID

    End Sub

    Public Sub Clear() Implements ICollectionExtension.Clear

        ' Items is the list wrapped by ReadOnlyCollection, so clearing it empties what callers see
        ' even though they cannot modify the collection themselves.
        Items.Clear()

    End Sub

    Public Sub Reload() Implements ICollectionExtension.Reload

        ' Unlike the constructor, Reload throws on a missing connection, and it does so before
        ' clearing, so the current items are kept.
        If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Throw New Exception("Connection wurde nicht initialisiert.")

        Items.Clear()
        ListItems(Connection, ID).ToList.ForEach(Sub(q As MittelWirkstoffeResistenzgruppen)
                                                     Items.Add(q)
                                                 End Sub)

    End Sub

    Private Shared Function ListItems(Connection As Connection, Optional ByVal ID As Integer = 0) As IEnumerable(Of MittelWirkstoffeResistenzgruppen)

        ' A ConcurrentBag is needed because Parallel.ForEach adds rows from several threads. The
        ' bag keeps no order, so the result is sorted again at the end.
        Dim result As New ConcurrentBag(Of MittelWirkstoffeResistenzgruppen)

        If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then
            Return result
        End If

        Using dt As New DataTable("Data")

            Select Case Connection.DatabaseType
                Case DatabaseType.SQLServer
                    Using da As New SqlDataAdapter(GetSelectCommand(ID), Connection.SqlConnection)
                        da.MissingSchemaAction = MissingSchemaAction.Add
                        With da.SelectCommand.Parameters
                            ' The parameter is added only when ID > 0, matching GetSelectCommand,
                            ' which writes the @MittelID placeholder only in that case.
                            If ID > 0 Then .AddWithValue("@MittelID", ID)
                        End With
                        da.Fill(dt)
                    End Using
                Case DatabaseType.MySQL
                    Using da As New MySqlDataAdapter(GetSelectCommand(ID), Connection.MySqlConnection)
                        da.MissingSchemaAction = MissingSchemaAction.Add
                        With da.SelectCommand.Parameters
                            If ID > 0 Then .AddWithValue("@MittelID", ID)
                        End With
                        da.Fill(dt)
                    End Using
                Case Else
                    ' For any other database type no query runs and the collection stays empty.
                    Return result
            End Select

            ' A table without columns means the fill produced no result set. The message is shown,
            ' but the method goes on and returns an empty sequence, because there are no rows.
            If Not dt.Columns.Any Then
                MessageBox.Show("Fehler beim Laden der Daten.", Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            Parallel.ForEach(dt.Rows.Cast(Of DataRow), Sub(Row As DataRow) result.Add(New MittelWirkstoffeResistenzgruppen(Row)))

            ' Drops Nothing entries and re-sorts by MittelBezeichnung, Wirkstoff, then Code. This
            ' restores the SQL ORDER BY, which the parallel inserts scrambled.
            Return result.Where(Function(q As MittelWirkstoffeResistenzgruppen) q IsNot Nothing).OrderBy(Function(q As MittelWirkstoffeResistenzgruppen) q.MittelBezeichnung).ThenBy(Function(q As MittelWirkstoffeResistenzgruppen) q.Wirkstoff).ThenBy(Function(q As MittelWirkstoffeResistenzgruppen) q.Code)

        End Using

    End Function

    Public Shared Function GetExportData(ByVal Connection As Connection) As DataTable

        GetExportData = New DataTable(Tables.tbl_gb_mittel_wirkstoffe_resistenzgruppen.TableName)

        Select Case Connection.DatabaseType
            Case DatabaseType.SQLServer
                Using da As New SqlDataAdapter(GetSelectCommand(0), Connection.SqlConnection)
                    da.MissingSchemaAction = MissingSchemaAction.Add
                    With da
                        ' FillSchema copies column types and keys from the source. Constraints are
                        ' then removed so that Fill can load rows that repeat a key value, as the
                        ' joins can produce.
                        .FillSchema(GetExportData, SchemaType.Source)
                        GetExportData.Constraints.Clear()
                        .Fill(GetExportData)
                    End With
                End Using
            Case DatabaseType.MySQL
                Using da As New MySqlDataAdapter(GetSelectCommand(0), Connection.MySqlConnection)
                    da.MissingSchemaAction = MissingSchemaAction.Add
                    With da
                        .FillSchema(GetExportData, SchemaType.Source)
                        GetExportData.Constraints.Clear()
                        .Fill(GetExportData)
                    End With
                End Using
        End Select

    End Function

    ''' <summary>
    ''' Starts from the Mittel–Wirkstoff mapping and LEFT JOINs the rest, so unmatched columns come
    ''' back NULL. Rows multiply per match: one ingredient with 2 restrictions and 3 resistence
    ''' groups yields 2×3 = 6 rows.
    ''' </summary>
    Private Shared Function GetSelectCommand(ID As Integer) As String

        Dim sb As New StringBuilder

        With sb
            .Append("SELECT ")
            .Append("tbl_global_pflanzenschutzmittel.MittelID AS MittelID, tbl_global_pflanzenschutzmittel.MittelBezeichnung AS MittelBezeichnung, tbl_global_pflanzenschutzmittel.Wirkung AS Wirkung, tbl_Wirkstoffe.WirkstoffID AS WirkstoffID, tbl_Wirkstoffe.Wirkstoff AS Wirkstoff, tbl_Wirkstoffe.WirkstoffEN AS WirkstoffEN, tbl_Wirkstoffe.WirkstoffNr AS WirkstoffNr, tbl_Mapping_MittelWirkstoffe.Menge AS Menge, tbl_Mapping_MittelWirkstoffe.Einheit AS Einheit, tbl_Wirkstoffe.Bemerkung AS Bemerkung_Wirkstoff, tbl_Auflagen.Auflage AS Auflage, tbl_Auflagen.Bemerkung AS Bemerkung_Auflage, tbl_Resistenzgruppen.ResGrpID AS ResGrpID, tbl_Resistenzgruppen.Code AS Code, tbl_Resistenzgruppen.Komitee AS Komitee, tbl_Resistenzgruppen.Wirkungsweise AS Wirkungsweise, tbl_Resistenzgruppen.Bemerkung AS Bemerkung_ResGrp, tbl_Resistenzgruppen.Farbe AS Farbe, tbl_Resistenzgruppen.Gruppenname AS Gruppenname, tbl_Resistenzgruppen.Zusatz AS Zusatz")
            .Append(" FROM tbl_Mapping_MittelWirkstoffe")
            .Append(" LEFT JOIN tbl_Wirkstoffe ON tbl_Wirkstoffe.WirkstoffID=tbl_Mapping_MittelWirkstoffe.WirkstoffID")
            .Append(" LEFT JOIN tbl_Mapping_Auflagen ON tbl_Mapping_Auflagen.WirkstoffID=tbl_Mapping_MittelWirkstoffe.WirkstoffID")
            .Append(" LEFT JOIN tbl_Auflagen ON tbl_Auflagen.AuflageID=tbl_Mapping_Auflagen.AuflageID")
            .Append(" LEFT JOIN tbl_global_pflanzenschutzmittel ON tbl_global_pflanzenschutzmittel.MittelID=tbl_Mapping_MittelWirkstoffe.MittelID")
            .Append(" LEFT JOIN tbl_Mapping_Resistenzgruppen ON tbl_Mapping_Resistenzgruppen.WirkstoffID=tbl_Wirkstoffe.WirkstoffID")
            .Append(" LEFT JOIN tbl_Resistenzgruppen ON tbl_Resistenzgruppen.ResGrpID=tbl_Mapping_Resistenzgruppen.ResGrpID")
            ' The @MittelID placeholder syntax is accepted by both SqlClient and MySqlConnector,
            ' so one query string serves both providers.
            If ID > 0 Then .Append(" WHERE tbl_global_pflanzenschutzmittel.MittelID=@MittelID")
            .Append(" ORDER BY tbl_global_pflanzenschutzmittel.MittelBezeichnung ASC, tbl_Wirkstoffe.Wirkstoff ASC, tbl_Resistenzgruppen.Code ASC")
        End With

        Return sb.ToString

    End Function

#End Region

End Class
