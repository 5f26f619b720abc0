' Loads the link rows between plant protection products and their active substances from SQL
' Server or MySQL and exposes them as a sorted, read-only list of Wirkstoff objects. ListItems
' builds the query through GetSelectCommand, fills a DataTable, and converts the rows in parallel,
' giving every row the same Auflage and Resistenzgruppe lists loaded once through Tmp. The
' constructors pass that result to the base collection, and Reload and Clear rewrite the wrapped
' Items list using the stored Connection and filter flag.
Imports Microsoft.Data
Imports System.Collections.ObjectModel
Imports System.Collections.Concurrent

Public Class WirkstoffMappingCollection : Inherits ReadOnlyCollection(Of Wirkstoff)
    Implements Atlas.ICollectionExtension

#Region "Funktionen"
    ''' <summary>
    ''' Returns an empty sequence without querying when the connection is missing, not initialized,
    ''' or of an unhandled database type. Each joined row becomes one Wirkstoff, so a product with
    ''' three active substances yields three items.
    ''' </summary>
    Private Shared Function ListItems(ByVal Connection As Connector.Connection,
                                      ByVal NurVerwendbar As Boolean) As IEnumerable(Of Wirkstoff)
        ' ConcurrentBag is used because the Parallel.ForEach below adds items from several threads
        ' at once.
        Dim v_list = New ConcurrentBag(Of Wirkstoff)

        If Connection Is Nothing OrElse Connection.ConnectionInitialized = False Then Return v_list

        Using v_dt As New DataTable("Data")
            Select Case Connection.DatabaseType
                Case DatabaseType.SQLServer
                    Using v_dataAdapter = New SqlClient.SqlDataAdapter(GetSelectCommand(NurVerwendbar), Connection.SqlConnection)
                        v_dataAdapter.MissingSchemaAction = MissingSchemaAction.Add

                        With v_dataAdapter
                            With .SelectCommand.Parameters
                                ' The parameter is added only when GetSelectCommand also wrote the
                                ' @Verwendbar placeholder, so both must receive the same flag.
                                If NurVerwendbar = True Then .AddWithValue("@Verwendbar", True)
                            End With

                            .Fill(v_dt)
                        End With
                    End Using
                Case DatabaseType.MySQL
                    Using v_dataAdapter = New MySqlConnector.MySqlDataAdapter(GetSelectCommand(NurVerwendbar), Connection.MySqlConnection)
                        v_dataAdapter.MissingSchemaAction = MissingSchemaAction.Add

                        With v_dataAdapter
                            With .SelectCommand.Parameters
                                If NurVerwendbar = True Then .AddWithValue("@Verwendbar", True)
                            End With

                            .Fill(v_dt)
                        End With
                    End Using
                Case Else : Return v_list
            End Select

            ' The message is shown but the method carries on, so a table without columns simply
            ' produces no items.
            If v_dt.Columns.Any = False Then MessageBox.Show("Fehler beim Laden der Daten.", Functions.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' Auflagen and Resistenzgruppen are loaded once per call and the same two lists are
            ' shared by every row instead of being queried per Wirkstoff; disposing Tmp clears
            ' those collections afterwards.
            Using v_tmp As New Tmp(Connection)
                Dim v_data = v_tmp.ToList()

                ' Rows are handled in no fixed order, so the ORDER BY of the query does not
                ' survive and the result is sorted again on return.
                Parallel.ForEach(Of DataRow)(v_dt.Rows.Cast(Of DataRow),
                                             Sub(Row)
                                                 v_list.Add(New Wirkstoff(Row, v_data.Item1, v_data.Item2) With {
                                                   .AnwendungID = Row.GetValue("Zulassungsnummer", .AnwendungID),
                                                   .Verwendbar = Row.GetValue("Verwendbar", .Verwendbar)
                                                 })
                                             End Sub)
            End Using
        End Using

        ' Sorting restores a stable order after the parallel loop, first by MittelBezeichnung and
        ' then by Wirkstoff: for products A and B, all substances of A come first, each group
        ' alphabetical.
        Return v_list.Where(Function(q) q IsNot Nothing).OrderBy(Function(q) q.MittelBezeichnung).ThenBy(Function(q) q.Wirkstoff)
    End Function

    Private Shared Function GetSelectCommand(ByVal NurVerwendbar As Boolean) As String
        Dim v_txt = New Text.StringBuilder
        With v_txt
            .Append("SELECT ")
            .Append("tbl_Mapping_MittelWirkstoffe.ID AS ID, tbl_global_pflanzenschutzmittel.MittelID AS MittelID, tbl_Wirkstoffe.WirkstoffID AS WirkstoffID, tbl_Mapping_MittelWirkstoffe.Menge AS Menge, tbl_Mapping_MittelWirkstoffe.Einheit AS Einheit, tbl_Wirkstoffe.Wirkstoff AS Wirkstoff, tbl_Wirkstoffe.WirkstoffEN AS WirkstoffEN, tbl_Wirkstoffe.WirkstoffNr AS WirkstoffNr, tbl_Wirkstoffe.Bemerkung AS Bemerkung, tbl_Wirkstoffe.CASNumber AS CASNumber, tbl_global_pflanzenschutzmittel.MittelBezeichnung AS MittelBezeichnung, tbl_global_pflanzenschutzmittel.Zulassungsnummer, tbl_global_pflanzenschutzmittel.Verwendbar")
            .Append(" FROM tbl_Mapping_MittelWirkstoffe")
            .Append(" INNER JOIN tbl_Wirkstoffe ON tbl_Wirkstoffe.WirkstoffID=tbl_Mapping_MittelWirkstoffe.WirkstoffID")
            .Append(" INNER JOIN tbl_global_pflanzenschutzmittel ON tbl_global_pflanzenschutzmittel.MittelID=tbl_Mapping_MittelWirkstoffe.MittelID")
            ' WHERE 1=1 lets the optional condition always be appended with a leading AND.
            .Append(" WHERE 1=1")
            If NurVerwendbar = True Then .Append(" AND tbl_global_pflanzenschutzmittel.Verwendbar=@Verwendbar")
            .Append(" ORDER BY tbl_global_pflanzenschutzmittel.MittelBezeichnung ASC, tbl_global_pflanzenschutzmittel.Zulassungsnummer ASC, tbl_Wirkstoffe.Wirkstoff ASC")
        End With

        Return v_txt.ToString
    End Function

    Public Shared Function GetExportData(ByVal Connection As Connector.Connection) As DataTable
        Dim v_dt = New DataTable(Quartier.Tables.tbl_gb_wirkstoffe.TableName)

        ' For a database type other than these two, the named but empty table is returned.
        Select Case Connection.DatabaseType
            Case DatabaseType.SQLServer
                Using v_dataAdapter = New SqlClient.SqlDataAdapter(GetSelectCommand(False), Connection.SqlConnection)
                    v_dataAdapter.MissingSchemaAction = MissingSchemaAction.Add

                    With v_dataAdapter
                        .FillSchema(v_dt, SchemaType.Source)
                        ' Removing constraints that FillSchema took from the source means no row
                        ' of the joined result can be rejected by them during Fill.
                        v_dt.Constraints.Clear()
                        .Fill(v_dt)
                    End With
                End Using
            Case DatabaseType.MySQL
                Using v_dataAdapter = New MySqlConnector.MySqlDataAdapter(GetSelectCommand(False), Connection.MySqlConnection)
                    v_dataAdapter.MissingSchemaAction = MissingSchemaAction.Add

                    With v_dataAdapter
                        .FillSchema(v_dt, SchemaType.Source)
                        v_dt.Constraints.Clear()
                        .Fill(v_dt)
                    End With
                End Using
        End Select

        Return v_dt
    End Function
#End Region

#Region "Subklassen"
    ''' <summary>
    ''' Datenauflistung.
    ''' </summary>
    Public NotInheritable Class Tmp : Inherits Object : Implements IDisposable
        Public ReadOnly Property Auflagen As AuflageMappingCollection = Nothing
        Public ReadOnly Property Resistenzgruppen As ResistenzgruppeMappingCollection = Nothing

        Protected Friend Sub New(ByVal Connection As Connector.Connection)
            Me._Auflagen = New AuflageMappingCollection(Connection)
            Me._Resistenzgruppen = New ResistenzgruppeMappingCollection(Connection)
        End Sub

        ''' <summary>
        ''' Item1 holds the Auflage list and Item2 the Resistenzgruppe list; ListItems passes them
        ''' to the Wirkstoff constructor in that order.
        ''' </summary>
        Public Function ToList() As Tuple(Of List(Of Auflage), List(Of Resistenzgruppe))
            Return New Tuple(Of List(Of Auflage), List(Of Resistenzgruppe))(Me.Auflagen.ToList(), Me.Resistenzgruppen.ToList())
        End Function

#Region "IDisposable Support"
        Private disposedValue As Boolean ' Dient zur Erkennung redundanter Aufrufe.

        ' IDisposable
        Protected Sub Dispose(disposing As Boolean)
            If Not Me.disposedValue Then
                If disposing Then
                End If

                ' Clearing happens whether or not disposing is True, and disposedValue makes any
                ' further Dispose call do nothing.
                Me.Auflagen.Clear()
                Me.Resistenzgruppen.Clear()
                Me.disposedValue = True
            End If
        End Sub

        ' IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Ändern Sie diesen Code nicht. Fügen Sie weiter oben in der Sub Dispose(disposing As Boolean)-Klasse Bereinigungscode hinzu.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region
    End Class
#End Region

#Region "Felder"
    Protected Friend Property Connection As Connector.Connection = Nothing Implements Atlas.ICollectionExtension.Connection
#End Region

#Region "Eigenschaften"
    ''' <summary>
    ''' Kept so that Reload repeats the same filtered or unfiltered query the collection was created
    ''' with.
    ''' </summary>
    Private Property NurVerwendbar As Boolean
#End Region


#Region "Ereignisse"
    Public Sub New(ByVal Connection As Connector.Connection)
        ' ListItems runs inside MyBase.New, before any field is set, so it receives the connection
        ' as an argument instead of reading Me.Connection.
        MyBase.New(ListItems(Connection, False).ToList)

        Me.Connection = Connection
        Me.NurVerwendbar = False
    End Sub

    Public Sub New(ByVal Connection As Connector.Connection,
                   ByVal NurVerwendbar As Boolean)
        MyBase.New(ListItems(Connection, NurVerwendbar).ToList)

        Me.Connection = Connection
        Me.NurVerwendbar = NurVerwendbar
    End Sub

    ''' <summary>
    ''' Used by XWhere; NurVerwendbar keeps its default False here, so Reload on such a copy loads
    ''' all rows without the predicate.
    ''' </summary>
    Private Sub New(ByVal Connection As Connector.Connection,
                    ByVal values As IEnumerable(Of Wirkstoff))
        MyBase.New(values.ToList)

        Me.Connection = Connection
    End Sub

    Public Function XWhere(ByVal predicate As Func(Of Wirkstoff, Boolean)) As WirkstoffMappingCollection
        Return New WirkstoffMappingCollection(Me.Connection, Me.Where(predicate))
    End Function

    Public Sub Clear() Implements Atlas.ICollectionExtension.Clear
        ' Items is the list wrapped by the read-only base class, so clearing it empties the
        ' collection for everyone holding this instance.
        Me.Items.Clear()
    End Sub

    Public Sub Reload() Implements Atlas.ICollectionExtension.Reload
        ' Unlike ListItems, which returns nothing for a missing connection, Reload throws before
        ' the current items are touched.
        If Me.Connection Is Nothing OrElse Me.Connection.ConnectionInitialized = False Then Throw New Exception("Connection wurde nicht initialisiert.")

        Me.Items.Clear()
        ' Items is emptied first and then refilled from a fresh query, so the collection is empty
        ' until the reload finishes.
        WirkstoffMappingCollection.ListItems(Me.Connection, Me.NurVerwendbar).ToList.ForEach(Sub(fe) Me.Items.Add(fe))
    End Sub
#End Region

End Class
