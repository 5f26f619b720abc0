' Synchronises the rows of tbl_Mapping_MittelWirkstoffe with a supplied list of Wirkstoff items,
' inside one transaction on either SQL Server or MySQL. MergeAsync first finds loaded Items that
' have no counterpart in the list by MittelID and WirkstoffID, and deletes those rows. It then
' upserts every list item with a statement for the current database, taken from the private
' command properties. Row counts go into a MergeResult. The connection is opened on demand and is
' not closed here.
Imports Atlas
Imports Atlas.Common
Imports Atlas.Quartier
Imports Atlas.Quartier.Api.PSM

Namespace Api.PSM
Public Class WirkstoffMappingCollection
  Inherits Thebe.WirkstoffMappingCollection

  ''' <summary>
  ''' Passes False for the second base constructor argument.
  ''' </summary>
  Public Sub New(ByVal Connection As Atlas.Connector.Connection)
    MyBase.New(Connection, False)
  End Sub

  Public Sub New(ByVal Connection As Atlas.Connector.Connection, ByVal NurVerwendbar As Boolean)
    MyBase.New(Connection, NurVerwendbar)
  End Sub

  ''' <summary>
  ''' Shadows hides the base MergeAsync, so this version runs only when it is called through a
  ''' reference typed as this class. A null or empty ItemList skips all database work and returns a
  ''' fresh MergeResult.
  ''' </summary>
  Shadows Async Function MergeAsync(ByVal ItemList As IEnumerable(Of Atlas.Quartier.Wirkstoff)) As Task(Of Atlas.Quartier.Api.PSM.MergeResult)
    Dim MergeResult = New MergeResult

    ' Example: Items holds (1,5) and (1,6), both Verwendbar and with a "/" in AnwendungID.
    ' ItemList holds (1,5) and (1,7). The group join on the key pair leaves only (1,6) without a
    ' match, so (1,6) is deleted, (1,5) is updated and (1,7) is inserted. The query is deferred,
    ' so it is evaluated when the delete loop enumerates it inside the transaction.
    If Not ItemList Is Nothing AndAlso ItemList.Any Then

      'Vorhandene gelöschte Einträge suchen
      Dim DeletableItems As IEnumerable(Of Atlas.Quartier.Wirkstoff) _
        = From q In Items
          Group Join i In ItemList On q.MittelID Equals i.MittelID And q.WirkstoffID Equals i.WirkstoffID Into Grp = Group
          Where Not Grp.Any AndAlso q.Verwendbar AndAlso q.AnwendungID.Contains("/")
          Select q

      ' A DatabaseType other than these two matches no case, so nothing is written and the empty
      ' result is returned.
      Select Case Connection.DatabaseType

        Case DatabaseType.SQLServer
          ' BeginTransaction needs an open connection, so it is opened here only if it is not open
          ' already.
          If Not Connection.SqlConnection.State = Data.ConnectionState.Open Then Connection.SqlConnection.Open()
          Using SqlTrans = Connection.SqlConnection.BeginTransaction
            Try

              ' One command is reused for every row. The parameters are cleared and the text is
              ' reassigned on each pass, so values from the previous row cannot leak into the next
              ' statement.
              Using Sql = New Microsoft.Data.SqlClient.SqlCommand(String.Empty, Connection.SqlConnection, SqlTrans)
                'Delete
                For Each q In DeletableItems
                  With Sql.Parameters
                    .Clear()
                    .AddWithValue("@MittelID", q.MittelID)
                    .AddWithValue("@WirkstoffID", q.WirkstoffID)
                  End With
                  Sql.CommandText = DeleteMergeCommand
                  MergeResult.Deleted += Await Sql.ExecuteNonQueryAsync
                Next

                'Insert or Update
                For Each q In ItemList
                  With Sql.Parameters
                    .Clear()
                    .AddWithValue("@MittelID", q.MittelID)
                    .AddWithValue("@WirkstoffID", q.WirkstoffID)
                    .AddWithValue("@Menge", q.Menge)
                    .AddWithValue("@Einheit", q.Einheit)
                  End With
                  Sql.CommandText = MergeCommandSql
                  MergeResult.UpdatedOrInserted += Await Sql.ExecuteNonQueryAsync
                Next
              End Using

              ' The commit comes only after both loops finish, so the deletions and upserts take
              ' effect together or not at all.
              SqlTrans.Commit()
            Catch ex As Exception
              ' The exception is not rethrown; the counts are reset, since the work is rolled back.
              MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
              ' The rollback undoes any deletes and upserts that already ran before the failing
              ' row.
              SqlTrans.Rollback()
              MergeResult = New MergeResult
            End Try
          End Using

        Case DatabaseType.MySQL
          If Not Connection.MySqlConnection.State = Data.ConnectionState.Open Then Connection.MySqlConnection.Open()
          Using MySqlTrans = Connection.MySqlConnection.BeginTransaction
            Try

              ' This follows the same delete-then-upsert sequence as the SQL Server branch, using
              ' MergeCommandMySql instead of MERGE.
              Using Sql = New MySqlConnector.MySqlCommand(String.Empty, Connection.MySqlConnection, MySqlTrans)
                'Delete
                For Each q In DeletableItems
                  With Sql.Parameters
                    .Clear()
                    .AddWithValue("@MittelID", q.MittelID)
                    .AddWithValue("@WirkstoffID", q.WirkstoffID)
                  End With
                  Sql.CommandText = DeleteMergeCommand
                  MergeResult.Deleted += Await Sql.ExecuteNonQueryAsync
                Next

                'Insert or Update
                For Each q In ItemList
                  With Sql.Parameters
                    .Clear()
                    .AddWithValue("@MittelID", q.MittelID)
                    .AddWithValue("@WirkstoffID", q.WirkstoffID)
                    .AddWithValue("@Menge", q.Menge)
                    .AddWithValue("@Einheit", q.Einheit)
                  End With
                  Sql.CommandText = MergeCommandMySql
                  MergeResult.UpdatedOrInserted += Await Sql.ExecuteNonQueryAsync
                Next
              End Using
              MySqlTrans.Commit()
            Catch ex As Exception
              MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
              MySqlTrans.Rollback()
              MergeResult = New MergeResult
            End Try
          End Using

      End Select
    End If

    Return MergeResult

  End Function

  ''' <summary>
  ''' Removes a single mapping, identified by the composite key of MittelID plus WirkstoffID. The
  ''' same command is used for both databases.
  ''' </summary>
  Private ReadOnly Property DeleteMergeCommand As String
    Get
      ' Delete-Merge-Command
      Dim Sql As New System.Text.StringBuilder
      With Sql
        .Append("DELETE FROM tbl_Mapping_MittelWirkstoffe")
        .Append(" WHERE MittelID=@MittelID AND WirkstoffID=@WirkstoffID")
      End With
      Return Sql.ToString
    End Get
  End Property

  ''' <summary>
  ''' Builds one T-SQL MERGE from a single-row source of the four parameters. When the key pair
  ''' exists, it updates Menge and Einheit; otherwise it inserts all four columns. The column lists
  ''' are joined with Cnst.SqlSeparatorBreak.
  ''' </summary>
  Private ReadOnly Property MergeCommandSql As String
    Get
      ' Merge-Command
      Dim Sql As New System.Text.StringBuilder
      With Sql
        .Append("MERGE INTO tbl_Mapping_MittelWirkstoffe AS target")
        .Append(" USING (SELECT ")
        .Append("@MittelID AS MittelID" & Cnst.SqlSeparatorBreak & "@WirkstoffID AS WirkstoffID" & Cnst.SqlSeparatorBreak & "@Menge AS Menge" & Cnst.SqlSeparatorBreak & "@Einheit AS Einheit")
        .Append(") AS source")
        .Append(" ON target.MittelID=source.MittelID AND target.WirkstoffID=source.WirkstoffID")
        .Append(" WHEN MATCHED THEN ")
        .Append("UPDATE SET ")
        .Append("target.Menge=source.Menge" & Cnst.SqlSeparatorBreak & "target.Einheit=source.Einheit")
        .Append(" WHEN NOT MATCHED THEN ")
        .Append("INSERT (")
        .Append("MittelID" & Cnst.SqlSeparatorBreak & "WirkstoffID" & Cnst.SqlSeparatorBreak & "Menge" & Cnst.SqlSeparatorBreak & "Einheit")
        .Append(") VALUES (")
        .Append("source.MittelID" & Cnst.SqlSeparatorBreak & "source.WirkstoffID" & Cnst.SqlSeparatorBreak & "source.Menge" & Cnst.SqlSeparatorBreak & "source.Einheit")
        .Append(");")
      End With
      Return Sql.ToString
    End Get
  End Property

  ''' <summary>
  ''' Emulates an upsert with two statements sent in one command. The UPDATE changes an existing
  ''' row. The INSERT ... FROM DUAL then adds the row only when no row with that key pair exists, so
  ''' an existing pair is not inserted a second time. The added count is the value the driver
  ''' returns for both statements together.
  ''' </summary>
  Private ReadOnly Property MergeCommandMySql As String
    Get
      Dim Sql As New System.Text.StringBuilder
      With Sql
          .Append("UPDATE tbl_Mapping_MittelWirkstoffe SET Menge=@Menge, Einheit=@Einheit WHERE MittelID=@MittelID AND WirkstoffID=@WirkstoffID;")
          .Append("INSERT INTO tbl_Mapping_MittelWirkstoffe (MittelID, WirkstoffID, Menge, Einheit) SELECT @MittelID, @WirkstoffID, @Menge, @Einheit FROM DUAL")
          .Append(" WHERE NOT EXISTS (SELECT 1 FROM tbl_Mapping_MittelWirkstoffe WHERE MittelID=@MittelID AND WirkstoffID=@WirkstoffID);")
      End With
      Return Sql.ToString
    End Get
  End Property

End Class
End Namespace
