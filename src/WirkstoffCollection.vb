' Loads rows of tbl_Wirkstoffe into a read-only, Wirkstoff-sorted list of WirkstoffItem, using a
' SQL Server or MySQL adapter depending on the connection's DatabaseType. The list holds all rows,
' or only the row matching a given WirkstoffID. Items are built in parallel and share one Tmp,
' which preloads the Resistenzgruppen and Auflagen collections for the same connection. Connection
' and ID are kept so Reload can rerun the same query into the inner list, while Filter builds a
' subset that has no connection.
Imports System.Collections.ObjectModel

''' <summary>
''' Collection mit Items aus der tbl_Wirkstoffe
''' </summary>
Public Class WirkstoffCollection
  Inherits ReadOnlyCollection(Of WirkstoffItem)
  Implements Atlas.ICollectionExtension

#Region "Private"
  Public Sub New(Connection As Atlas.Connector.Connection)
    MyBase.New(ListItems(Connection).ToList)
    Me.Connection = Connection
    ID = 0
  End Sub

  Public Sub New(Connection As Atlas.Connector.Connection, ID As Integer)
    MyBase.New(ListItems(Connection, ID).ToList)
    Me.Connection = Connection
    Me.ID = ID
  End Sub

  Private Shared Function ListItems(Connection As Atlas.Connector.Connection, Optional ID As Integer = 0) As IEnumerable(Of WirkstoffItem)
    Dim concurrent As New Concurrent.ConcurrentBag(Of WirkstoffItem)

    ' Without an initialized connection, the result is an empty collection rather than an
    ' exception.
    If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Return concurrent

    Using tmpTable As New DataTable("Data")
      Select Case Connection.DatabaseType
        Case Atlas.DatabaseType.SQLServer
          ' An ID above 0 adds the WHERE clause and its parameter; 0 or a negative ID loads every
          ' row.
          Using adat As New Microsoft.Data.SqlClient.SqlDataAdapter(GetSelectCommand(ID), Connection.SqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
            With adat.SelectCommand.Parameters
              If ID > 0 Then .AddWithValue("@WirkstoffID", ID)
            End With
            adat.Fill(tmpTable)
          End Using
        Case Atlas.DatabaseType.MySQL
          Using adat As New MySqlConnector.MySqlDataAdapter(GetSelectCommand(ID), Connection.MySqlConnection) With {.MissingSchemaAction = MissingSchemaAction.Add}
            With adat.SelectCommand.Parameters
              If ID > 0 Then .AddWithValue("@WirkstoffID", ID)
            End With
            adat.Fill(tmpTable)
          End Using
        Case Else
          Return concurrent
      End Select

      ' A result with no columns only shows a message, and loading carries on with zero rows.
      If tmpTable.Columns.Count = 0 Then
        MessageBox.Show("Fehler beim Laden der Daten.", Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
      End If

      ' One Tmp instance serves every row's constructor, and its collections are cleared once the
      ' loop ends.
      Using tmp As New Tmp(Connection)
        ' Rows land in the ConcurrentBag in arbitrary order, so the SQL ORDER BY is lost and the
        ' result is sorted again below.
        Parallel.ForEach(tmpTable.Rows.Cast(Of DataRow),
                           Sub(Row)
                             concurrent.Add(New WirkstoffItem(Row, tmp))
                           End Sub)
      End Using

      ' Nothing entries are dropped, then items are ordered by Wirkstoff.
      Return From eintrag In concurrent Where eintrag IsNot Nothing Order By eintrag.Wirkstoff
    End Using
  End Function

#End Region

#Region "Public Properties & Functions"
  Private Shared Function GetSelectCommand(ID As Integer) As String
    Dim sql As New Text.StringBuilder
    With sql
      .Append("SELECT * FROM tbl_Wirkstoffe")
      ' For ID 5 this yields "SELECT * FROM tbl_Wirkstoffe WHERE WirkstoffID=@WirkstoffID ORDER BY
      ' Wirkstoff ASC".
      If ID > 0 Then .Append(" WHERE WirkstoffID=@WirkstoffID")
      .Append(" ORDER BY Wirkstoff ASC")
    End With
    Return sql.ToString
  End Function

  Public Function Filter(ByVal predicate As Func(Of WirkstoffItem, Boolean)) As WirkstoffCollection
    ' The subset is built with the constructor that sets Connection to Nothing, so calling Reload
    ' on it throws.
    Return New WirkstoffCollection(Where(predicate).ToList)
  End Function

  Protected Friend Property Connection As Atlas.Connector.Connection Implements Atlas.ICollectionExtension.Connection
  Private Property ID As Integer

  Public Sub Clear() Implements Atlas.ICollectionExtension.Clear
    Items.Clear()
  End Sub

  Public Sub Reload() Implements Atlas.ICollectionExtension.Reload
    If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Throw New Exception("Connection wurde nicht initialisiert.")
    Items.Clear()
    ' The inner list is emptied before the query runs, so if loading fails the collection stays
    ' empty.
    ListItems(Connection, ID).ToList.ForEach(Sub(fe) Items.Add(fe))
  End Sub

  Protected Friend Sub New(ByVal Matches As List(Of WirkstoffItem))
    MyBase.New(Matches)
    Connection = Nothing
  End Sub

#End Region

  Public NotInheritable Class Tmp
    Implements IDisposable

    Public ReadOnly Property Resistenzgruppen As ResistenzgruppeCollection
    Public ReadOnly Property Auflagen As AuflageMappingCollection

    Protected Friend Sub New(Connection As Atlas.Connector.Connection)
      Resistenzgruppen = New ResistenzgruppeCollection(Connection)
      Auflagen = New AuflageMappingCollection(Connection)
    End Sub

    Private disposedValue As Boolean
    Protected Sub Dispose(disposing As Boolean)
      If Not disposedValue Then
        If disposing Then

        End If

        ' Both collections are cleared whether or not disposing is True, and disposedValue keeps
        ' this to a single run.
        Resistenzgruppen.Clear()
        Auflagen.Clear()
        disposedValue = True
      End If
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(disposing:=True)
      GC.SuppressFinalize(Me)
    End Sub
  End Class
End Class
