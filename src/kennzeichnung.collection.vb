' Loads rows of tbl_Kennzeichnungen as KennzeichnungItem objects into a collection that callers
' can read but not edit. The collection holds either every row or only the row for one ID.
' ListItems gets its query from GetSelectCommand, fills a DataTable through the SQL Server or
' MySQL adapter picked by Connection.DatabaseType, and wraps each row in an item. The constructors
' store the Connection and ID, and Reload reuses them to refill the same instance.
Imports Atlas.Extensions

Public Class KennzeichnungCollection : Inherits ObjectModel.ReadOnlyCollection(Of KennzeichnungItem) : Implements Atlas.ICollectionExtension

#Region "Static methods"
    ''' <summary>
    ''' Returns an empty result, with no message, when the connection is missing or uninitialized or
    ''' uses another database type.
    ''' </summary>
    Private Shared Function ListItems(ByVal Connection As Atlas.Connector.Connection, Optional ByVal ID As Integer = 0) As IEnumerable(Of KennzeichnungItem)
        Dim lst As New Concurrent.ConcurrentBag(Of KennzeichnungItem)

        If Connection Is Nothing OrElse Connection.ConnectionInitialized = False Then Return lst
        Using dTable As New DataTable("Data")
            Select Case Connection.DatabaseType
                Case Atlas.DatabaseType.SQLServer
                    Using dAdapter As New Microsoft.Data.SqlClient.SqlDataAdapter(GetSelectCommand(ID), Connection.SqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
                        With dAdapter
                            With .SelectCommand.Parameters
                                ' The parameter is bound only when ID > 0, the same test
                                ' GetSelectCommand uses for its WHERE clause, so the two
                                ' conditions must stay matched.
                                If ID > 0 Then .AddWithValue("@KennzeichnungID", ID)
                            End With

                            .Fill(dTable)
                        End With
                    End Using
                Case Atlas.DatabaseType.MySQL
                    Using dAdapter As New MySqlConnector.MySqlDataAdapter(GetSelectCommand(ID), Connection.MySqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
                        With dAdapter
                            With .SelectCommand.Parameters
                                If ID > 0 Then .AddWithValue("@KennzeichnungID", ID)
                            End With

                            .Fill(dTable)
                        End With
                    End Using
                Case Else : Return lst
            End Select

            ' A table without columns is reported to the user, but loading carries on and yields
            ' no items.
            If dTable.Columns.Any = False Then MessageBox.Show("Fehler beim Laden der Daten.", Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' Rows are converted in parallel, so the bag has no order, and the Order By below
            ' sorts by Kennzeichnung again.
            Parallel.ForEach(dTable.Rows.Cast(Of DataRow), Sub(Row) lst.Add(New KennzeichnungItem(Row)))
        End Using

        Return From item In lst
               Where Not item Is Nothing
               Order By item.Kennzeichnung Ascending
    End Function
    Private Shared Function GetSelectCommand(ByVal ID As Integer) As String
        Dim cmd As New Text.StringBuilder

        With cmd
            .Append("SELECT * FROM tbl_Kennzeichnungen")
            ' ID = 5 gives "SELECT * FROM tbl_Kennzeichnungen WHERE
            ' KennzeichnungID=@KennzeichnungID ORDER BY Kennzeichnung ASC", and ID = 0 or less
            ' selects all rows.
            If ID > 0 Then .Append(" WHERE KennzeichnungID=@KennzeichnungID")
            .Append(" ORDER BY Kennzeichnung ASC")
        End With

        Return cmd.ToString
    End Function
#End Region

    Private Property ID As Integer
    Public Sub New(ByVal Connection As Atlas.Connector.Connection)
        ' The List built by ToList is what Items wraps, so Clear and Reload can change it.
        MyBase.New(ListItems(Connection).ToList)
        Me.Connection = Connection

        ID = 0
    End Sub
    Public Sub New(ByVal Connection As Atlas.Connector.Connection, ByVal ID As Integer)
        MyBase.New(ListItems(Connection, ID).ToList)
        Me.Connection = Connection

        Me.ID = ID
    End Sub
    Protected Friend Property Connection As Atlas.Connector.Connection Implements Atlas.ICollectionExtension.Connection

    Public Sub Clear() Implements Atlas.ICollectionExtension.Clear
        Items.Clear()
    End Sub
    Public Sub Reload() Implements Atlas.ICollectionExtension.Reload
        ' This throws, whereas ListItems would quietly return nothing for the same connection.
        If Connection Is Nothing OrElse Connection.ConnectionInitialized = False Then Throw New Exception("Connection wurde nicht initialisiert.")

        Items.Clear()
        ListItems(Connection, ID).ToList.ForEach(Sub(f) Items.Add(f))
    End Sub
End Class
