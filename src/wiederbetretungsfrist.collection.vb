' Fills a read-only collection of WiederbetretungsfristItem from tbl_Fristen, with either every
' row or the single row whose FristID equals a given ID. ListItems gets its SQL from
' GetSelectCommand and runs it with the SQL Server or MySQL adapter selected by
' Connection.DatabaseType. It then wraps each row in an item and sorts the items by KodeID. The
' constructors keep the Connection and ID, which Reload uses to query again and replace the
' contents in place.
Imports Atlas.Extensions

Public Class WiederbetretungsfristCollection : Inherits ObjectModel.ReadOnlyCollection(Of WiederbetretungsfristItem) : Implements Atlas.ICollectionExtension

#Region "Static methods"
    Private Shared Function ListItems(ByVal Connection As Atlas.Connector.Connection, Optional ByVal ID As Integer = 0) As IEnumerable(Of WiederbetretungsfristItem)
        Dim lst As New Concurrent.ConcurrentBag(Of WiederbetretungsfristItem)

        ' No connection, an uninitialized one or an unknown database type all end in an empty
        ' result without any message.
        If Connection Is Nothing OrElse Connection.ConnectionInitialized = False Then Return lst
        Using dTable As New DataTable("Data")
            Select Case Connection.DatabaseType
                Case Atlas.DatabaseType.SQLServer
                    Using dAdapter As New Microsoft.Data.SqlClient.SqlDataAdapter(GetSelectCommand(ID), Connection.SqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
                        With dAdapter
                            With .SelectCommand.Parameters
                                ' @FristID is bound only for ID > 0, exactly when GetSelectCommand
                                ' adds the matching WHERE clause.
                                If ID > 0 Then .AddWithValue("@FristID", ID)
                            End With

                            .Fill(dTable)
                        End With
                    End Using
                Case Atlas.DatabaseType.MySQL
                    Using dAdapter As New MySqlConnector.MySqlDataAdapter(GetSelectCommand(ID), Connection.MySqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
                        With dAdapter
                            With .SelectCommand.Parameters
                                If ID > 0 Then .AddWithValue("@FristID", ID)
                            End With

                            .Fill(dTable)
                        End With
                    End Using
                Case Else : Return lst
            End Select

            ' Columns are missing when the fill returned nothing, and the error box is shown but
            ' no exception follows.
            If dTable.Columns.Any = False Then MessageBox.Show("Fehler beim Laden der Daten.", Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' Parallel.ForEach fills the bag in no fixed order, so the result is sorted again by
            ' KodeID below.
            Parallel.ForEach(dTable.Rows.Cast(Of DataRow), Sub(Row) lst.Add(New WiederbetretungsfristItem(Row)))
        End Using

        Return From item In lst
               Where Not item Is Nothing
               Order By item.KodeID Ascending
    End Function
    Private Shared Function GetSelectCommand(ByVal ID As Integer) As String
        Dim cmd As New Text.StringBuilder

        With cmd
            .Append("SELECT * FROM tbl_Fristen")
            ' ID = 2 produces "SELECT * FROM tbl_Fristen WHERE FristID=@FristID ORDER BY KodeID
            ' ASC", and ID = 0 drops the WHERE part and selects all rows.
            If ID > 0 Then .Append(" WHERE FristID=@FristID")
            .Append(" ORDER BY KodeID ASC")
        End With

        Return cmd.ToString
    End Function
#End Region

    Private Property ID As Integer
    Public Sub New(ByVal Connection As Atlas.Connector.Connection)
        ' The list from ToList is the one Items wraps, which lets Clear and Reload modify it.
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
        ' Unlike ListItems, Reload throws on a missing or uninitialized connection.
        If Connection Is Nothing OrElse Connection.ConnectionInitialized = False Then Throw New Exception("Connection wurde nicht initialisiert.")

        ' The collection is emptied before the query runs, so an exception there leaves no items.
        Items.Clear()
        ListItems(Connection, ID).ToList.ForEach(Sub(f) Items.Add(f))
    End Sub
End Class
