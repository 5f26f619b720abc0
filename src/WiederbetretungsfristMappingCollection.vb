' Loads the withdrawal-period mappings of plant-protection products, by joining
' tbl_Mapping_Fristen with tbl_Fristen and tbl_global_pflanzenschutzmittel, into a read-only
' collection of Wiederbetretungsfrist objects on SQL Server or MySQL. GetSelectCommand builds one
' query whose optional filters ListItems must match with parameters. The constructors run
' ListItems and remember their filters so that Reload can repeat the same query. GetExportData
' uses the same query without filters to fill a DataTable, optionally keeping only rows that have
' a Frist.
Imports System.Collections.ObjectModel
Imports System.Collections.Concurrent
Imports System.Threading.Tasks
Imports System.Text

Imports Atlas.Extensions.Extensions_DataRow
Imports Atlas.Extensions.Extensions_Collections
Imports Atlas.Extensions.Extensions_String
Imports Atlas.Quartier.Variables

Imports Microsoft.Data.SqlClient
Imports MySqlConnector

Public Class WiederbetretungsfristMappingCollection
  Inherits ReadOnlyCollection(Of Atlas.Quartier.Wiederbetretungsfrist)
  Implements Atlas.ICollectionExtension

#Region "Properties"

  ''' <summary>
  ''' Returns an empty sequence when the connection is Nothing or not initialized. Otherwise it
  ''' fills a DataTable and turns each row into a Wiederbetretungsfrist.
  ''' </summary>
  Private Shared Function ListItems(Connection As Atlas.Connector.Connection, Optional NurVerwendbar As Boolean = False, Optional MittelID As Integer = 0) As IEnumerable(Of Atlas.Quartier.Wiederbetretungsfrist)
    Dim Suchliste As New ConcurrentBag(Of Atlas.Quartier.Wiederbetretungsfrist)

    If Connection IsNot Nothing AndAlso Connection.ConnectionInitialized Then
      Using Data As New DataTable("Data")

        Select Case Connection.DatabaseType
          Case Atlas.DatabaseType.SQLServer
            Using DataAdapter As New SqlDataAdapter(GetSelectCommand(NurVerwendbar, MittelID), Connection.SqlConnection)
              DataAdapter.MissingSchemaAction = MissingSchemaAction.Add

              With DataAdapter
                With .SelectCommand.Parameters
                  ' Parameters are added under exactly the conditions GetSelectCommand uses for
                  ' its WHERE clauses, so each placeholder gets a value. A MittelID of zero or
                  ' less means no product filter.
                  If NurVerwendbar Then .AddWithValue("@Verwendbar", NurVerwendbar)
                  If MittelID > 0 Then
                    .AddWithValue("@MittelID", MittelID)
                  End If
                End With

                .Fill(Data)
              End With
            End Using

          Case Atlas.DatabaseType.MySQL
            Using DataAdapter As New MySqlDataAdapter(GetSelectCommand(NurVerwendbar, MittelID), Connection.MySqlConnection)
              DataAdapter.MissingSchemaAction = MissingSchemaAction.Add

              With DataAdapter
                With .SelectCommand.Parameters
                  If NurVerwendbar Then .AddWithValue("@Verwendbar", NurVerwendbar)
                  If MittelID > 0 Then
                    .AddWithValue("@MittelID", MittelID)
                  End If
                End With

                .Fill(Data)
              End With
            End Using

          Case Else
            ' Other database types return the empty bag without querying.
            Return Suchliste
        End Select

        ' The message is only shown. Processing continues, and with no rows the result is empty.
        If Data.Columns.Any = False Then
          MessageBox.Show("Fehler beim Laden der Daten.", Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        ' Rows are converted in parallel into a ConcurrentBag, so the SQL ORDER BY is lost.
        ' AnwendungID is read from the Zulassungsnummer column, and the value set by the row
        ' constructor is passed as the second argument.
        Parallel.ForEach(Data.Rows.Cast(Of DataRow), Sub(Row As DataRow)
                                                       Suchliste.Add(New Atlas.Quartier.Wiederbetretungsfrist(Row) With {
                                                                                                                  .AnwendungID = Row.GetValue("Zulassungsnummer", .AnwendungID),
                                                                                                                  .Verwendbar = Row.GetValue("Verwendbar", .Verwendbar)}
                                                       )
                                                     End Sub
        )
        ' Restores an order after the parallel fill, by MittelBezeichnung and then KodeID. Unlike
        ' the SQL ordering, Zulassungsnummer is not a sort key here. The query is deferred and
        ' runs when the caller calls ToList.
        Return (From q In Suchliste Where q IsNot Nothing Order By q.MittelBezeichnung Ascending, q.KodeID Ascending)
      End Using
    End If

    ' Reached only when the connection check at the top fails.
    Return Suchliste
  End Function

  Private Shared Function GetSelectCommand(NurVerwendbar As Boolean, MittelID As Integer) As String
    Dim SqlCommandString As New StringBuilder

    With SqlCommandString
      .Append("SELECT ")

      .Append("tbl_Mapping_Fristen.ID, tbl_Mapping_Fristen.FristID, tbl_Mapping_Fristen.MittelID, tbl_Fristen.KodeID, tbl_Fristen.Frist, tbl_Fristen.Zusatz, tbl_global_pflanzenschutzmittel.MittelBezeichnung, tbl_global_pflanzenschutzmittel.Zulassungsnummer, tbl_global_pflanzenschutzmittel.Verwendbar")

      .Append(" FROM tbl_Mapping_Fristen")
      .Append(" INNER JOIN tbl_Fristen ON tbl_Fristen.FristID=tbl_Mapping_Fristen.FristID")
      .Append(" INNER JOIN tbl_global_pflanzenschutzmittel ON tbl_global_pflanzenschutzmittel.MittelID=tbl_Mapping_Fristen.MittelID")

      .Append(" WHERE 1=1")
      If NurVerwendbar Then
        .Append(" AND tbl_global_pflanzenschutzmittel.Verwendbar=@Verwendbar")
      End If
      If MittelID > 0 Then
        .Append(" AND tbl_global_pflanzenschutzmittel.MittelID=@MittelID")
      End If

      .Append(" ORDER BY tbl_global_pflanzenschutzmittel.MittelBezeichnung ASC, tbl_global_pflanzenschutzmittel.Zulassungsnummer ASC, tbl_Fristen.KodeID ASC")
    End With

    Return SqlCommandString.ToString
  End Function

  ''' <summary>
  ''' Always runs the unfiltered query. Unlike ListItems, it does not check the connection, and
  ''' database types other than the two shown leave the table empty.
  ''' </summary>
  Public Shared Function GetExportData(Connection As Atlas.Connector.Connection, OnlyExportable As Boolean) As DataTable
    Dim exportData As New DataTable(Atlas.Quartier.Tables.tbl_gb_wiederbetretungsfristen.TableName)

    Select Case Connection.DatabaseType
      Case Atlas.DatabaseType.SQLServer
        Using DataAdapter As New SqlDataAdapter(GetSelectCommand(False, 0), Connection.SqlConnection)
          DataAdapter.MissingSchemaAction = MissingSchemaAction.Add

          With DataAdapter
            ' The source schema is loaded first for column types. Its constraints are then cleared
            ' so that keys taken from the joined tables cannot reject rows during Fill.
            .FillSchema(exportData, SchemaType.Source)
            exportData.Constraints.Clear()
            .Fill(exportData)
          End With
        End Using

      Case Atlas.DatabaseType.MySQL
        Using DataAdapter As New MySqlDataAdapter(GetSelectCommand(False, 0), Connection.MySqlConnection)
          DataAdapter.MissingSchemaAction = MissingSchemaAction.Add

          With DataAdapter
            .FillSchema(exportData, SchemaType.Source)
            exportData.Constraints.Clear()
            .Fill(exportData)
          End With
        End Using
    End Select

    Dim newExportData As DataTable
    If OnlyExportable Then
      ' Builds a Wiederbetretungsfrist per row only to test Frist. Rows whose Frist is empty are
      ' dropped, and the remaining items are joined back to their original DataRows by the ID
      ' column.
      Dim exports = From NewItem In (From q In exportData.Rows.OfType(Of DataRow)()
                                     Select New Atlas.Quartier.Wiederbetretungsfrist(q) With {
                                                            .AnwendungID = q.GetValue("Zulassungsnummer", .AnwendungID),
                                                            .Verwendbar = q.GetValue("Verwendbar", .Verwendbar)})
                    Where Not NewItem.Frist.IsEmptyOrNothing
                    Join Row In exportData.Rows.OfType(Of DataRow)() On NewItem.ID Equals Row.GetValue("ID", 0)
                    Select Row

      ' Clone copies only the schema, and ImportRow then copies each kept row with its values.
      newExportData = exportData.Clone()
      For Each dataRow In exports
        newExportData.ImportRow(dataRow)
      Next
    Else
      ' Without filtering, the filled table itself is returned.
      newExportData = exportData
    End If

    Return newExportData
  End Function
#End Region

#Region "Constructor"

#Region "Properties"
  ''' <summary>
  ''' These filters are stored so that Reload repeats the query the instance was built with.
  ''' </summary>
  Private Property MittelID As Integer
  Private Property NurVerwendbar As Boolean

#End Region

  ''' <summary>
  ''' MyBase.New runs ListItems before Connection and the filters are assigned, so the data is
  ''' loaded from the parameter and not from the properties.
  ''' </summary>
  Sub New(Connection As Atlas.Connector.Connection)
    MyBase.New(ListItems(Connection).ToList)
    Me.Connection = Connection
    Me.NurVerwendbar = False
    Me.MittelID = 0
  End Sub

  Sub New(Connection As Atlas.Connector.Connection, NurVerwendbar As Boolean)
    MyBase.New(ListItems(Connection, NurVerwendbar).ToList)
    Me.Connection = Connection
    Me.NurVerwendbar = NurVerwendbar
    Me.MittelID = 0
  End Sub

  Sub New(Connection As Atlas.Connector.Connection, MittelID As Integer)
    ' The empty argument leaves NurVerwendbar at its default of False.
    MyBase.New(ListItems(Connection,, MittelID).ToList)
    Me.Connection = Connection
    Me.NurVerwendbar = False
    Me.MittelID = MittelID
  End Sub

  Sub New(Connection As Atlas.Connector.Connection, NurVerwendbar As Boolean, MittelID As Integer)
    MyBase.New(ListItems(Connection, NurVerwendbar, MittelID).ToList)
    Me.Connection = Connection
    Me.NurVerwendbar = NurVerwendbar
    Me.MittelID = MittelID
  End Sub
#End Region

#Region "Functions"
  ''' <summary>
  ''' Kept after construction so that Reload can query again.
  ''' </summary>
  Protected Friend Property Connection As Atlas.Connector.Connection = Nothing Implements Atlas.ICollectionExtension.Connection '-> Zum Aktuallisieren der Liste

  Public Sub Clear() Implements Atlas.ICollectionExtension.Clear
    ' Items is the list wrapped by ReadOnlyCollection, so this empties the collection despite its
    ' read-only interface.
    Me.Items.Clear()
  End Sub

  Public Sub Reload() Implements Atlas.ICollectionExtension.Reload
    ' Unlike ListItems, which quietly returns nothing, Reload throws when the connection is
    ' missing or uninitialized.
    If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then
      Throw New Exception("Connection wurde nicht initialisiert.")
    End If

    ' The old items are removed before the new ones are added, so the result reflects only the
    ' latest query, in the order produced by ListItems.
    Me.Items.Clear()
    ListItems(Me.Connection, Me.NurVerwendbar, Me.MittelID).ToList.ForEach(Sub(q) Me.Items.Add(q))
  End Sub

#End Region

End Class
