' Loads rows that join tbl_Mapping_Kennzeichnungen with tbl_Kennzeichnungen and
' tbl_global_pflanzenschutzmittel, on SQL Server or MySQL, into a read-only collection of
' Quartier.Kennzeichnung items. GetSelectCommand builds the one query text used by both ListItems
' and GetExportData. ListItems feeds the constructors and Reload, while GetExportData returns the
' raw rows as a DataTable. The connection and the NurVerwendbar flag are kept from construction so
' that Reload repeats the same query, and Clear and Reload change the wrapped list through Items.
Imports Atlas
Imports Atlas.Extensions

Public Class KennzeichnungMappingCollection
    Inherits ObjectModel.ReadOnlyCollection(Of Quartier.Kennzeichnung)
    Implements ICollectionExtension

#Region "Shared Methods"

    ''' <summary>
    ''' Returns an empty sequence rather than failing when the connection is missing or
    ''' uninitialised, or when the database type is neither SQL Server nor MySQL. With NurVerwendbar
    ''' False, rows are returned whatever their Verwendbar value.
    ''' </summary>
    Private Shared Function ListItems(ByVal Connection As Connector.Connection, Optional ByVal NurVerwendbar As Boolean = False) As IEnumerable(Of Quartier.Kennzeichnung)
        Dim ReturnValue As New Concurrent.ConcurrentBag(Of Quartier.Kennzeichnung)

        If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Return ReturnValue

        Using ValueTable As New DataTable("Data")
            Select Case Connection.DatabaseType
                Case DatabaseType.SQLServer
                    Using Adapter As New Microsoft.Data.SqlClient.SqlDataAdapter(GetSelectCommand(NurVerwendbar), Connection.SqlConnection)
                        ' MissingSchemaAction.Add lets Fill create the columns from the result
                        ' set, because the table starts without any.
                        Adapter.MissingSchemaAction = MissingSchemaAction.Add
                        With Adapter
                            With .SelectCommand.Parameters
                                ' The parameter is added only when True, matching
                                ' GetSelectCommand, which writes @Verwendbar into the query only
                                ' in that case.
                                If NurVerwendbar Then .AddWithValue("@Verwendbar", NurVerwendbar)
                            End With

                            .Fill(ValueTable)
                        End With
                    End Using
                Case DatabaseType.MySQL
                    Using Adapter As New MySqlConnector.MySqlDataAdapter(GetSelectCommand(NurVerwendbar), Connection.MySqlConnection)
                        Adapter.MissingSchemaAction = MissingSchemaAction.Add
                        With Adapter
                            With .SelectCommand.Parameters
                                If NurVerwendbar Then .AddWithValue("@Verwendbar", NurVerwendbar)
                            End With

                            .Fill(ValueTable)
                        End With
                    End Using
                Case Else
                    Return ReturnValue
            End Select

            ' Only a dialog is shown here; the method still goes on and returns whatever the table
            ' holds, sorted.
            If Not ValueTable.Columns.Any Then MessageBox.Show("Fehler beim Laden der Daten.", Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Rows are converted on several threads, which is why the results go into a
            ' ConcurrentBag. In each initializer, the property value left by the
            ' Kennzeichnung(Row) constructor is passed as the fallback to GetValue.
            Parallel.ForEach(ValueTable.Rows.Cast(Of DataRow),
            Sub(Row As DataRow)
                ReturnValue.Add(New Quartier.Kennzeichnung(Row) With {.AnwendungID = Row.GetValue("Zulassungsnummer", .AnwendungID),
                                                                      .Verwendbar = Row.GetValue("Verwendbar", .Verwendbar)})
            End Sub)

            ' Parallel.ForEach adds rows to the bag in no fixed order, so the SQL ORDER BY is
            ' lost and the list is sorted again here by the same three keys (AnwendungID holds
            ' Zulassungsnummer).
            Return ReturnValue.Where(Function(q) q IsNot Nothing).
                OrderBy(Function(q) q.Kennzeichnung).
                ThenBy(Function(q) q.MittelBezeichnung).
                ThenBy(Function(q) q.AnwendungID)
        End Using
    End Function

    Private Shared Function GetSelectCommand(ByVal NurVerwendbar As Boolean) As String
        Dim Command As New Text.StringBuilder

        With Command
            .Append("SELECT ")
            .Append($"tbl_Mapping_Kennzeichnungen.ID AS ID, tbl_global_pflanzenschutzmittel.MittelID AS MittelID, tbl_Kennzeichnungen.KennzeichnungID AS KennzeichnungID, tbl_Kennzeichnungen.KodeID AS KodeID, tbl_Kennzeichnungen.Kennzeichnung AS Kennzeichnung, tbl_Kennzeichnungen.Zusatz AS Zusatz, tbl_global_pflanzenschutzmittel.MittelBezeichnung AS MittelBezeichnung, tbl_global_pflanzenschutzmittel.Zulassungsnummer, tbl_global_pflanzenschutzmittel.Verwendbar")
            .Append(" FROM tbl_Mapping_Kennzeichnungen")
            .Append(" INNER JOIN tbl_Kennzeichnungen ON tbl_Kennzeichnungen.KennzeichnungID=tbl_Mapping_Kennzeichnungen.KennzeichnungID")
            .Append(" INNER JOIN tbl_global_pflanzenschutzmittel ON tbl_global_pflanzenschutzmittel.MittelID=tbl_Mapping_Kennzeichnungen.MittelID")
            .Append($" WHERE {1}={1}")
            If NurVerwendbar Then .Append(" AND tbl_global_pflanzenschutzmittel.Verwendbar=@Verwendbar")
            .Append(" ORDER BY tbl_Kennzeichnungen.Kennzeichnung ASC, tbl_global_pflanzenschutzmittel.MittelBezeichnung ASC, tbl_global_pflanzenschutzmittel.Zulassungsnummer ASC")
        End With

        Return Command.ToString
    End Function

    ''' <summary>
    ''' Always runs the unfiltered query. An unknown database type yields an empty table named after
    ''' tbl_gb_kennzeichnungen.
    ''' </summary>
    Public Shared Function GetExportData(ByVal Connection As Connector.Connection, ByVal OnlyExportable As Boolean) As DataTable
        Dim ReturnValue As New DataTable(Quartier.Tables.tbl_gb_kennzeichnungen.TableName)

        Select Case Connection.DatabaseType
            Case DatabaseType.SQLServer
                Using Adapter As New Microsoft.Data.SqlClient.SqlDataAdapter(GetSelectCommand(False), Connection.SqlConnection)
                    Adapter.MissingSchemaAction = MissingSchemaAction.Add
                    With Adapter
                        ' FillSchema takes column types from the source; clearing Constraints
                        ' afterwards drops the keys it added, so Fill does not enforce them on the
                        ' joined rows.
                        .FillSchema(ReturnValue, SchemaType.Source)
                        ReturnValue.Constraints.Clear()

                        .Fill(ReturnValue)
                    End With
                End Using
            Case DatabaseType.MySQL
                Using Adapter As New MySqlConnector.MySqlDataAdapter(GetSelectCommand(False), Connection.MySqlConnection)
                    Adapter.MissingSchemaAction = MissingSchemaAction.Add
                    With Adapter
                        .FillSchema(ReturnValue, SchemaType.Source)
                        ReturnValue.Constraints.Clear()

                        .Fill(ReturnValue)
                    End With
                End Using
        End Select

        ' Keeps only the rows whose mapped Kennzeichnung is not empty, then joins the kept items
        ' back to their source rows by ID.
        If OnlyExportable Then
            Dim FilteredData As IEnumerable(Of DataRow) = ReturnValue.Rows.OfType(Of DataRow).
                Select(Function(q) New Quartier.Kennzeichnung(q) With {.AnwendungID = q.GetValue("Zulassungsnummer", .AnwendungID),
                                                                        .Verwendbar = q.GetValue("Verwendbar", .Verwendbar)}).
                Where(Function(NewItem) Not NewItem.Kennzeichnung.IsEmptyOrNothing).
                Join(ReturnValue.Rows.OfType(Of DataRow),
                     Function(NewItem) NewItem.ID,
                     Function(Row) Row.GetValue(Of Integer)("ID"),
                     Function(NewItem, Row) Row)

            ' FilteredData is lazy but bound to the old table's Rows, so the loop still reads the
            ' original rows after ReturnValue becomes the empty Clone. ImportRow copies each kept
            ' row into that clone.
            ReturnValue = ReturnValue.Clone
            For Each Row As DataRow In FilteredData
                ReturnValue.ImportRow(Row)
            Next
        End If

        Return ReturnValue
    End Function

#End Region
#Region "Private Properties"

    ''' <summary>
    ''' Set by both constructors and checked by Reload.
    ''' </summary>
    Protected Friend Property Connection As Connector.Connection = Nothing Implements ICollectionExtension.Connection
    ''' <summary>
    ''' Stored so that Reload applies the same filter as the constructor.
    ''' </summary>
    Private Property NurVerwendbar As Boolean


#End Region
#Region "Constructor"

    ''' <summary>
    ''' Loads immediately, without the Verwendbar filter.
    ''' </summary>
    Public Sub New(ByVal Connection As Connector.Connection)
        MyBase.New(ListItems(Connection).ToList)

        Me.Connection = Connection
    End Sub

    Public Sub New(ByVal Connection As Connector.Connection, ByVal NurVerwendbar As Boolean)
        MyBase.New(ListItems(Connection, NurVerwendbar).ToList)

        Me.Connection = Connection
        Me.NurVerwendbar = NurVerwendbar
    End Sub

#End Region
#Region "Public Methods"

    ''' <summary>
    ''' Items is the List built with ToList in the constructor, so it can be emptied despite the
    ''' read-only base class.
    ''' </summary>
    Public Sub Clear() Implements ICollectionExtension.Clear
        Items.Clear()
    End Sub

    Public Sub Reload() Implements ICollectionExtension.Reload
        ' Unlike ListItems, which quietly returns nothing, Reload throws on an unusable
        ' connection.
        If Me.Connection Is Nothing OrElse Not Me.Connection.ConnectionInitialized Then Throw New Exception("Connection wurde nicht initialisiert.")

        Items.Clear()
        ' The result is built fully with ToList and then added item by item, since Items cannot be
        ' swapped out.
        ListItems(Me.Connection, Me.NurVerwendbar).ToList.ForEach(Sub(q) Items.Add(q))
    End Sub

#End Region

End Class
