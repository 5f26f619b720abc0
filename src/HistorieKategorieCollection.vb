' Wraps the rows of tbl_global_historie_kategorie as a read-only list of HistorieKategorieItem,
' sorted by Beschreibung. The constructor and Reload both load through ListItems. ListItems picks
' a SQL Server or MySQL adapter from the connection, fills a DataTable with the query built by
' GetSelectCommand and converts the rows in parallel. The connection is kept so that Reload can
' query again later.
Imports System.Collections.ObjectModel
Imports Atlas
Imports Atlas.Connector
Imports Atlas.Extensions
Imports Atlas.Functions

Public NotInheritable Class HistorieKategorieCollection
    Inherits ReadOnlyCollection(Of HistorieKategorieItem)
    Implements ICollectionExtension

#Region "Methods"

    ''' <summary>
    ''' Returns an empty sequence when the connection is missing or uninitialised, or its database
    ''' type is neither SQL Server nor MySQL; an ID of zero or less loads every row.
    ''' </summary>
    Private Shared Function ListItems(Connection As Connection, Optional ID As Integer = 0) As IEnumerable(Of HistorieKategorieItem)
        Dim oList As New Concurrent.ConcurrentBag(Of HistorieKategorieItem)

        If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Return oList

        Using DataTable_Data As New DataTable("Data")
            Select Case Connection.DatabaseType
                Case DatabaseType.SQLServer
                    Using SqlDa_Data As New Microsoft.Data.SqlClient.SqlDataAdapter(GetSelectCommand(ID), Connection.SqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
                        With SqlDa_Data
                            With .SelectCommand.Parameters
                                ' The parameter is added only when ID is positive, which is
                                ' exactly when GetSelectCommand adds the WHERE clause, so query
                                ' text and parameters stay in step.
                                If ID > 0 Then .AddWithValue("@HistorieKategorieID", ID)
                            End With
                            .Fill(DataTable_Data)
                        End With
                    End Using

                Case DatabaseType.MySQL
                    Using MySqlDa_Data As New MySqlConnector.MySqlDataAdapter(GetSelectCommand(ID), Connection.MySqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
                        With MySqlDa_Data
                            With .SelectCommand.Parameters
                                If ID > 0 Then .AddWithValue("@HistorieKategorieID", ID)
                            End With
                            .Fill(DataTable_Data)
                        End With
                    End Using

                Case Else
                    Return oList
            End Select

            ' No columns means the fill returned nothing; the user is warned, but an empty
            ' sequence is still returned.
            If Not DataTable_Data.Columns.Any Then MessageBox.Show("Fehler beim Laden der Daten.", GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' Rows are converted concurrently into a thread-safe bag, which keeps no order, so the
            ' query below drops null items and sorts again.
            Parallel.ForEach(Of DataRow)(DataTable_Data.Rows.Cast(Of DataRow), Sub(Row) oList.Add(New HistorieKategorieItem(Row)))

            Return From q As HistorieKategorieItem In oList
                   Where Not q Is Nothing
                   Order By q.Beschreibung
        End Using
    End Function

    Private Shared Function GetSelectCommand(ID As Integer) As String
        Dim oSqlCommand As New Text.StringBuilder
        With oSqlCommand
            .Append("SELECT * FROM tbl_global_historie_kategorie")

            If ID > 0 Then .Append(" WHERE HistorieKategorieID=@HistorieKategorieID")
            .Append(" ORDER BY Beschreibung ASC")

            Return .ToString
        End With
    End Function

    Public Sub Clear() Implements ICollectionExtension.Clear
        Items.Clear()
    End Sub

    Public Sub Reload() Implements ICollectionExtension.Reload
        ' Unlike ListItems, which returns an empty result here, Reload treats a missing connection
        ' as an error.
        If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Throw New Exception("Connection wurde nicht initialisiert.")
        Items.Clear()
        ' Items is the list handed to the base constructor, so clearing and refilling it updates
        ' this collection in place.
        ListItems(Connection, ID).ToList.ForEach(Sub(fe) Items.Add(fe))
    End Sub

#End Region

#Region "Constructors"

    Public Sub New(Connection As Connection)
        ' ToList runs the lazy query before the base class wraps it, so Items is a List that Clear
        ' and Reload can change.
        MyBase.New(ListItems(Connection).ToList)
        Me.Connection = Connection
    End Sub

#End Region

#Region "Properties"

    Private Property ID As Integer

    Private Property Connection As Connection Implements ICollectionExtension.Connection

#End Region

End Class
