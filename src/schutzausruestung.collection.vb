' Turns tbl_Schutzausruestung rows into SchutzausruestungItem objects inside a read-only
' collection. The collection holds all rows or only the row with a given SchutzID. ListItems takes
' its SQL from GetSelectCommand, picks the SQL Server or MySQL adapter from
' Connection.DatabaseType, fills a DataTable and converts each row, ordering the items by KodeID.
' The Connection and ID stored by the constructors are reused by Reload, which replaces the
' contents of the same instance.
Imports Atlas.Extensions

Public Class SchutzausruestungCollection : Inherits ObjectModel.ReadOnlyCollection(Of SchutzausruestungItem) : Implements Atlas.ICollectionExtension

#Region "Static methods"
    Private Shared Function ListItems(ByVal Connection As Atlas.Connector.Connection, Optional ByVal ID As Integer = 0) As IEnumerable(Of SchutzausruestungItem)
        Dim lst As New Concurrent.ConcurrentBag(Of SchutzausruestungItem)

        ' An absent or uninitialized connection returns the empty bag at once, as does an
        ' unsupported database type.
        If Connection Is Nothing OrElse Connection.ConnectionInitialized = False Then Return lst
        Using dTable As New DataTable("Data")
            Select Case Connection.DatabaseType
                Case Atlas.DatabaseType.SQLServer
                    Using dAdapter As New Microsoft.Data.SqlClient.SqlDataAdapter(GetSelectCommand(ID), Connection.SqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
                        With dAdapter
                            With .SelectCommand.Parameters
                                ' This must mirror GetSelectCommand, because @SchutzID exists in
                                ' the SQL only when ID > 0.
                                If ID > 0 Then .AddWithValue("@SchutzID", ID)
                            End With

                            .Fill(dTable)
                        End With
                    End Using
                Case Atlas.DatabaseType.MySQL
                    Using dAdapter As New MySqlConnector.MySqlDataAdapter(GetSelectCommand(ID), Connection.MySqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
                        With dAdapter
                            With .SelectCommand.Parameters
                                If ID > 0 Then .AddWithValue("@SchutzID", ID)
                            End With

                            .Fill(dTable)
                        End With
                    End Using
                Case Else : Return lst
            End Select

            ' When the fill produced no columns the user is warned, and the method continues with
            ' zero rows.
            If dTable.Columns.Any = False Then MessageBox.Show("Fehler beim Laden der Daten.", Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' Rows become items concurrently, so their order in the bag is arbitrary until the
            ' KodeID sort below.
            Parallel.ForEach(dTable.Rows.Cast(Of DataRow), Sub(Row) lst.Add(New SchutzausruestungItem(Row)))
        End Using

        Return From item In lst
               Where Not item Is Nothing
               Order By item.KodeID Ascending
    End Function
    Private Shared Function GetSelectCommand(ByVal ID As Integer) As String
        Dim cmd As New Text.StringBuilder

        With cmd
            .Append("SELECT * FROM tbl_Schutzausruestung")
            ' With ID = 7 the command reads "SELECT * FROM tbl_Schutzausruestung WHERE
            ' SchutzID=@SchutzID ORDER BY KodeID ASC", and any ID of 0 or less loads every row.
            If ID > 0 Then .Append(" WHERE SchutzID=@SchutzID")
            .Append(" ORDER BY KodeID ASC")
        End With

        Return cmd.ToString
    End Function
#End Region

    Private Property ID As Integer
    Public Sub New(ByVal Connection As Atlas.Connector.Connection)
        ' Items wraps the List produced here, so Clear and Reload can alter the contents.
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
        ' Reload demands a usable connection and throws, while ListItems would return nothing.
        If Connection Is Nothing OrElse Connection.ConnectionInitialized = False Then Throw New Exception("Connection wurde nicht initialisiert.")

        ' The old items go first, so a query that throws leaves the collection empty.
        Items.Clear()
        ListItems(Connection, ID).ToList.ForEach(Sub(f) Items.Add(f))
    End Sub
End Class
