' Reads tbl_Resistenzgruppen into ResistenzgruppeItem objects held in a sealed, read-only
' collection. It holds either all groups or only the group whose ResGrpID matches.
' GetSelectCommand supplies the SQL, and ListItems runs it through the SQL Server or MySQL adapter
' chosen by Connection.DatabaseType, builds one item per row and sorts the result by Code. The
' constructors save the Connection and ID so that Reload can repeat the same query into the
' existing instance.
Imports System.Text
Imports Atlas.Extensions

Public NotInheritable Class ResistenzgruppeCollection : Inherits ObjectModel.ReadOnlyCollection(Of ResistenzgruppeItem) : Implements Atlas.ICollectionExtension

#Region "Static methods"
    Private Shared Function ListItems(ByVal Connection As Atlas.Connector.Connection, Optional ByVal ID As Integer = 0) As IEnumerable(Of ResistenzgruppeItem)
        Dim lst As New Concurrent.ConcurrentBag(Of ResistenzgruppeItem)

        ' A missing or uninitialized connection, like an unknown database type below, yields an
        ' empty result rather than an error.
        If Connection Is Nothing OrElse Connection.ConnectionInitialized = False Then Return lst
        Using dTable As New DataTable("Data")
            Select Case Connection.DatabaseType
                Case Atlas.DatabaseType.SQLServer
                    Using dAdapter As New Microsoft.Data.SqlClient.SqlDataAdapter(GetSelectCommand(ID), Connection.SqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
                        With dAdapter
                            With .SelectCommand.Parameters
                                ' @ResGrpID is added only for ID > 0, which matches the condition
                                ' under which GetSelectCommand writes the WHERE clause.
                                If ID > 0 Then .AddWithValue("@ResGrpID", ID)
                            End With

                            .Fill(dTable)
                        End With
                    End Using
                Case Atlas.DatabaseType.MySQL
                    Using dAdapter As New MySqlConnector.MySqlDataAdapter(GetSelectCommand(ID), Connection.MySqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
                        With dAdapter
                            With .SelectCommand.Parameters
                                If ID > 0 Then .AddWithValue("@ResGrpID", ID)
                            End With

                            .Fill(dTable)
                        End With
                    End Using
                Case Else : Return lst
            End Select

            ' A table without columns brings up an error box, after which an empty list is still
            ' returned.
            If dTable.Columns.Any = False Then MessageBox.Show("Fehler beim Laden der Daten.", Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)

            ' Parallel conversion leaves the bag unordered, which is why the query below sorts by
            ' Code.
            Parallel.ForEach(dTable.Rows.Cast(Of DataRow), Sub(Row) lst.Add(New ResistenzgruppeItem(Row)))
        End Using

        Return From item In lst
               Where Not item Is Nothing
               Order By item.Code Ascending
    End Function
    Private Shared Function GetSelectCommand(ByVal ID As Integer) As String
        Dim cmd As New Text.StringBuilder

        With cmd
            .Append("SELECT * FROM tbl_Resistenzgruppen")
            ' For ID = 3 the command becomes "SELECT * FROM tbl_Resistenzgruppen WHERE
            ' ResGrpID=@ResGrpID ORDER BY Code ASC", and for ID = 0 the WHERE part is left out.
            If ID > 0 Then .Append(" WHERE ResGrpID=@ResGrpID")
            .Append(" ORDER BY Code ASC")
        End With

        Return cmd.ToString
    End Function
#End Region

    Private Property ID As Integer
    Public Sub New(ByVal Connection As Atlas.Connector.Connection)
        ' ToList gives the base class a mutable List to wrap, which Clear and Reload later modify.
        MyBase.New(ListItems(Connection).ToList)
        Me.Connection = Connection

        ID = 0
    End Sub
    Public Sub New(ByVal Connection As Atlas.Connector.Connection, ByVal ID As Integer)
        MyBase.New(ListItems(Connection, ID).ToList)
        Me.Connection = Connection

        Me.ID = ID
    End Sub
    ''' <summary>
    ''' The property is private, yet still reachable through ICollectionExtension.Connection, and
    ''' Reload reads it for each refresh.
    ''' </summary>
    Private Property Connection As Atlas.Connector.Connection Implements Atlas.ICollectionExtension.Connection

    Public Sub Clear() Implements Atlas.ICollectionExtension.Clear
        Items.Clear()
    End Sub
    Public Sub Reload() Implements Atlas.ICollectionExtension.Reload
        If Connection Is Nothing OrElse Connection.ConnectionInitialized = False Then Throw New Exception("Connection wurde nicht initialisiert.")

        ' Clearing comes first, so if the query below throws, the collection is left empty.
        Items.Clear()
        ListItems(Connection, ID).ToList.ForEach(Sub(f) Items.Add(f))
    End Sub
End Class
