' Writes rows of tbl_Wirkstoffe to SQL Server or MySQL, chosen by the connection's DatabaseType,
' as one batch inside one transaction per call. Each public method opens the connection if needed
' and reuses a single command whose text comes from one of the private SQL-building properties. It
' rebinds the parameters for each item and sums the affected-row counts. Any exception shows a
' message box, rolls back the whole batch and zeroes the reported count, so callers see either the
' full count or nothing. The parameter names bound in the methods must match the placeholders in
' those SQL strings.
Namespace Api.PSM

  Public Class WirkstoffCollection
    Inherits Thebe.WirkstoffCollection

#Region "Properties"
    Private Property ID As Integer
#End Region

#Region "Constructor"
    Sub New(ByVal Connection As Atlas.Connector.Connection)
      MyBase.New(Connection)
    End Sub
    Sub New(ByVal Connection As Atlas.Connector.Connection, ByVal ID As Integer)
      MyBase.New(Connection, ID)
    End Sub
#End Region

#Region "Public Functions"

#Disable Warning BC42301
    ''' <summary>
    ''' Update Wirkstoff und WirkstoffEN über WirkstoffNr
    ''' </summary>
    Public Async Function UpdateViaApiPsmAsync(ByVal ItemList As IEnumerable(Of WirkstoffItem)) As Task(Of Integer)
      Dim result As Integer = 0
      ' An empty or missing list returns 0 without touching the connection.
      If ItemList Is Nothing OrElse Not ItemList.Any Then
        Return result
      End If

      ' Keeps only incoming items whose WirkstoffNr matches an item already held in Me.Items, so
      ' numbers not loaded in this collection are skipped rather than inserted. The query is
      ' deferred and runs during the loop inside the transaction. If Me.Items holds a number
      ' twice, the matching incoming item is yielded, and updated, twice.
      Dim Join = From q In ItemList Join i In Me.Items On q.WirkstoffNr Equals i.WirkstoffNr Select q

      Select Case Connection.DatabaseType
        Case Atlas.DatabaseType.SQLServer
          With Me.Connection.SqlConnection
            ' Opens the connection only when it is not already Open. Nothing in this class closes
            ' it again.
            If Not .State = ConnectionState.Open Then
              .Open()
            End If
          End With

          ' One transaction covers all items, so a failure on any item also undoes the earlier
          ' ones.
          Using SQLTrans As Microsoft.Data.SqlClient.SqlTransaction = Me.Connection.SqlConnection.BeginTransaction
            Try
              Using l_SqlCommand As New Microsoft.Data.SqlClient.SqlCommand(Me.UpdateCommandViaWirkstoffNr, Me.Connection.SqlConnection, SQLTrans)
                With l_SqlCommand
                  For Each Item As Thebe.WirkstoffItem In Join
                    With .Parameters
                      ' Parameters are cleared on each pass because the same command object is
                      ' reused for every item.
                      .Clear()
                      .AddWithValue("@Wirkstoff", Item.Wirkstoff)
                      .AddWithValue("@WirkstoffEN", Item.WirkstoffEN)
                      .AddWithValue("@WirkstoffNr", Item.WirkstoffNr)
                    End With
                    ' ExecuteNonQueryAsync returns the number of rows affected. For example, three
                    ' matched items that each hit one row give a result of 3.
                    result += Await .ExecuteNonQueryAsync
                  Next
                End With
              End Using

              SQLTrans.Commit()

            Catch ex As Exception
              ' On any error the user sees the message, the batch is rolled back and 0 is
              ' returned, even if some rows had already been counted.
              MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
              SQLTrans.Rollback()
              result = 0
            End Try
          End Using

        ' Same steps as the SQL Server branch, using MySqlConnector types and the same UPDATE
        ' text.
        Case Atlas.DatabaseType.MySQL
          With Me.Connection.MySqlConnection
            If Not .State = ConnectionState.Open Then
              .Open()
            End If
          End With

          Using SQLTrans As MySqlConnector.MySqlTransaction = Me.Connection.MySqlConnection.BeginTransaction
            Try
              Using l_MySqlCommand As New MySqlConnector.MySqlCommand(Me.UpdateCommandViaWirkstoffNr, Me.Connection.MySqlConnection, SQLTrans)
                With l_MySqlCommand
                  For Each Item As Thebe.WirkstoffItem In Join
                    With .Parameters
                      .Clear()
                      .AddWithValue("@Wirkstoff", Item.Wirkstoff)
                      .AddWithValue("@WirkstoffEN", Item.WirkstoffEN)
                      .AddWithValue("@WirkstoffNr", Item.WirkstoffNr)
                    End With
                    result += Await .ExecuteNonQueryAsync
                  Next
                End With
              End Using
              SQLTrans.Commit()
            Catch ex As Exception
              MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
              SQLTrans.Rollback()
              result = 0
            End Try
          End Using

        Case Else
          ' -1 marks an unsupported database type, distinct from 0 for nothing updated or a
          ' rolled-back batch.
          Return -1
      End Select

      Return result

    End Function

    ''' <summary>
    ''' Update "Wirkstoffnummer" über Wirkstoff
    ''' </summary>
    ''' <remarks>2024-01-11</remarks>
    Public Function UpdateWirkstoffNr(ByVal ItemList As IEnumerable(Of WirkstoffItem)) As Integer
      ' Unlike UpdateViaApiPsmAsync, every item is sent without filtering against Me.Items, and
      ' the statements run synchronously.
      Dim result As Integer = 0
      If ItemList Is Nothing OrElse Not ItemList.Any Then
        Return result
      End If

      Select Case Connection.DatabaseType
        Case Atlas.DatabaseType.SQLServer
          With Me.Connection.SqlConnection
            If Not .State = ConnectionState.Open Then
              .Open()
            End If
          End With

          Using SQLTrans As Microsoft.Data.SqlClient.SqlTransaction = Me.Connection.SqlConnection.BeginTransaction
            Try
              Using l_SqlCommand As New Microsoft.Data.SqlClient.SqlCommand(Me.UpdateCommandWirkstoffNr, Me.Connection.SqlConnection, SQLTrans)
                With l_SqlCommand
                  For Each Item As Thebe.WirkstoffItem In ItemList
                    With .Parameters
                      .Clear()
                      ' Matching is by name: each row whose Wirkstoff equals the item's gets the
                      ' item's WirkstoffNr. For example, two rows with the same name both change
                      ' and add 2 to result.
                      .AddWithValue("@WirkstoffNr", Item.WirkstoffNr)
                      .AddWithValue("@Wirkstoff", Item.Wirkstoff)
                    End With
                    result += .ExecuteNonQuery
                  Next
                End With
              End Using
              SQLTrans.Commit()
            Catch ex As Exception
              MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
              SQLTrans.Rollback()
              result = 0
            End Try
          End Using

        Case Atlas.DatabaseType.MySQL
          With Me.Connection.MySqlConnection
            If Not .State = ConnectionState.Open Then
              .Open()
            End If
          End With

          Using SQLTrans As MySqlConnector.MySqlTransaction = Me.Connection.MySqlConnection.BeginTransaction
            Try
              Using l_MySqlCommand As New MySqlConnector.MySqlCommand(Me.UpdateCommandWirkstoffNr, Me.Connection.MySqlConnection, SQLTrans)
                With l_MySqlCommand
                  For Each Item As Thebe.WirkstoffItem In ItemList
                    With .Parameters
                      .Clear()
                      .AddWithValue("@WirkstoffNr", Item.WirkstoffNr)
                      .AddWithValue("@Wirkstoff", Item.Wirkstoff)
                    End With
                    result += .ExecuteNonQuery
                  Next
                End With
              End Using
              SQLTrans.Commit()
            Catch ex As Exception
              MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
              SQLTrans.Rollback()
              result = 0
            End Try
          End Using

        Case Else
          ' -1 for an unsupported database type, as in UpdateViaApiPsmAsync.
          Return -1
      End Select

      Return result

    End Function
#Enable Warning BC42301

    ''' <summary>
    ''' Upserts each item by WirkstoffNr, writing Wirkstoff, WirkstoffEN and Einheit, and reports
    ''' the summed affected rows in UpdatedOrInserted.
    ''' </summary>
    Public Async Function MergeAsync(ByVal ItemList As IEnumerable(Of WirkstoffItem)) As Task(Of Atlas.Quartier.Api.PSM.MergeResult)
      Dim result As New Atlas.Quartier.Api.PSM.MergeResult
      If ItemList Is Nothing OrElse Not ItemList.Any Then
        Return result
      End If

      ' Unlike the update methods, this also returns an empty result when the connection is
      ' missing or not initialized.
      If Me.Connection Is Nothing OrElse Not Me.Connection.ConnectionInitialized Then
        Return result
      End If

      Select Case Me.Connection.DatabaseType
        Case Atlas.DatabaseType.SQLServer
          With Me.Connection.SqlConnection
            If Not .State = ConnectionState.Open Then
              .Open()
            End If
          End With

          Using SQLTrans As Microsoft.Data.SqlClient.SqlTransaction = Me.Connection.SqlConnection.BeginTransaction
            Try
              ' SQL Server runs the single MERGE statement from MergeCommandSql once per item.
              Using l_SqlCommand As New Microsoft.Data.SqlClient.SqlCommand(Me.MergeCommandSql, Me.Connection.SqlConnection, SQLTrans)
                With l_SqlCommand
                  For Each Item As Thebe.WirkstoffItem In ItemList
                    With .Parameters
                      .Clear()
                      .AddWithValue("@WirkstoffNr", Item.WirkstoffNr)
                      .AddWithValue("@Wirkstoff", Item.Wirkstoff)
                      .AddWithValue("@WirkstoffEN", Item.WirkstoffEN)
                      .AddWithValue("@Einheit", Item.Einheit)
                    End With
                    ' With MERGE each item counts 1 whether it was updated or inserted, so 5 items
                    ' give UpdatedOrInserted 5.
                    result.UpdatedOrInserted += Await .ExecuteNonQueryAsync
                  Next
                End With
              End Using
              SQLTrans.Commit()
            Catch ex As Exception
              MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
              SQLTrans.Rollback()
              ' A fresh MergeResult discards any partial count after the rollback.
              result = New Atlas.Quartier.Api.PSM.MergeResult
            End Try
          End Using

        Case Atlas.DatabaseType.MySQL
          With Me.Connection.MySqlConnection
            If Not .State = ConnectionState.Open Then
              .Open()
            End If
          End With

          Using SQLTrans As MySqlConnector.MySqlTransaction = Me.Connection.MySqlConnection.BeginTransaction
            Try
              ' MySQL uses the two-statement text from MergeCommandMySql, and the count returned
              ' covers both statements together.
              Using l_MySqlCommand As New MySqlConnector.MySqlCommand(Me.MergeCommandMySql, Me.Connection.MySqlConnection, SQLTrans)
                With l_MySqlCommand
                  For Each Item As Thebe.WirkstoffItem In ItemList
                    With .Parameters
                      .Clear()
                      .AddWithValue("@WirkstoffNr", Item.WirkstoffNr)
                      .AddWithValue("@Wirkstoff", Item.Wirkstoff)
                      .AddWithValue("@WirkstoffEN", Item.WirkstoffEN)
                      .AddWithValue("@Einheit", Item.Einheit)
                    End With
                    result.UpdatedOrInserted += Await .ExecuteNonQueryAsync
                  Next
                End With
              End Using
              SQLTrans.Commit()
            Catch ex As Exception
              MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
              SQLTrans.Rollback()
              result = New Atlas.Quartier.Api.PSM.MergeResult
            End Try
          End Using
        Case Else
          ' Unsupported types return the empty result rather than a -1 marker.
          Return result
      End Select

      Return result

    End Function

#End Region

#Region "Private"
    ''' <summary>
    ''' Parameter names here must match those bound in UpdateViaApiPsmAsync. WirkstoffNr is only the
    ''' key and is not changed.
    ''' </summary>
    Private ReadOnly Property UpdateCommandViaWirkstoffNr As String
      Get
        Dim Sql As New System.Text.StringBuilder

        With Sql
          .Append("UPDATE tbl_Wirkstoffe SET ")
          .Append("Wirkstoff=@Wirkstoff, WirkstoffEN=@WirkstoffEN")
          .Append(" WHERE WirkstoffNr=@WirkstoffNr")
        End With

        Return Sql.ToString

      End Get
    End Property
    ''' <summary>
    ''' Reverse of the previous statement: Wirkstoff is the key and WirkstoffNr is the value
    ''' written. Used by UpdateWirkstoffNr.
    ''' </summary>
    Private ReadOnly Property UpdateCommandWirkstoffNr As String
      Get
        Dim Sql As New System.Text.StringBuilder

        With Sql
          .Append("UPDATE tbl_Wirkstoffe SET ")
          .Append("WirkstoffNr=@WirkstoffNr")
          .Append(" WHERE Wirkstoff=@Wirkstoff")
        End With

        Return Sql.ToString

      End Get
    End Property

    ''' <summary>
    ''' The error flag on Obsolete makes any reference a compile error. Inserts go through the merge
    ''' commands instead.
    ''' </summary>
    <Obsolete("Use MergeCommandSql instead.", True)>
    Private ReadOnly Property InsertCommand As String
      Get
        Dim Sql As New System.Text.StringBuilder

        With Sql
          .Append("INSERT INTO tbl_Wirkstoffe (")
          .Append("WirkstoffNr, Wirkstoff, WirkstoffEN, Einheit, ResGrpID, Bemerkung")
          .Append(") VALUES (")
          .Append("@WirkstoffNr, @Wirkstoff, @WirkstoffEN, @Einheit, @ResGrpID, @Bemerkung")
          .Append(")")
        End With

        Return Sql.ToString

      End Get
    End Property

    Private ReadOnly Property MergeCommandSql As String
      Get
        Dim Sql As New System.Text.StringBuilder

        With Sql
          ' The source is a one-row derived table built from the parameters, so each execution
          ' merges exactly one item keyed on WirkstoffNr.
          .Append("MERGE INTO tbl_Wirkstoffe AS target")
          .Append(" USING (SELECT ")
          .Append("@WirkstoffNr AS WirkstoffNr, " &
                  "@Wirkstoff AS Wirkstoff, " &
                  "@WirkstoffEN AS WirkstoffEN, " &
                  "@Einheit AS Einheit")
          .Append(") AS source")
          .Append(" ON target.WirkstoffNr=source.WirkstoffNr")

          .Append(" WHEN MATCHED THEN ")
          .Append("UPDATE SET ")
          .Append("target.Wirkstoff=source.Wirkstoff, " &
                  "target.WirkstoffEN=source.WirkstoffEN, " &
                  "target.Einheit=source.Einheit")

          .Append(" WHEN NOT MATCHED THEN ")
          .Append("INSERT (")
          ' Column and value lists are joined with Atlas.Common.Cnst.SqlSeparatorBreak, and both
          ' lists must stay in the same order.
          .Append("WirkstoffNr" & Atlas.Common.Cnst.SqlSeparatorBreak &
                  "Wirkstoff" & Atlas.Common.Cnst.SqlSeparatorBreak &
                  "WirkstoffEN" & Atlas.Common.Cnst.SqlSeparatorBreak &
                   "Einheit")
          .Append(") VALUES (")
          .Append("source.WirkstoffNr" & Atlas.Common.Cnst.SqlSeparatorBreak &
                   "source.Wirkstoff" & Atlas.Common.Cnst.SqlSeparatorBreak &
                   "source.WirkstoffEN" & Atlas.Common.Cnst.SqlSeparatorBreak &
                   "source.Einheit")
          ' SQL Server requires a MERGE statement to end with a semicolon.
          .Append(");")
        End With

        Return Sql.ToString

      End Get
    End Property

    ''' <summary>
    ''' MySQL has no MERGE, so this emulates it with an UPDATE followed by an INSERT guarded by NOT
    ''' EXISTS, sent as one command text.
    ''' </summary>
    Private ReadOnly Property MergeCommandMySql As String
      Get
        Dim Sql As New System.Text.StringBuilder

        With Sql
          ' The UPDATE must come first; if the INSERT ran first, the new row would then also match
          ' the UPDATE. For an existing number 42, the UPDATE hits that row and the INSERT adds
          ' nothing. For a new number, the UPDATE hits nothing and the INSERT adds one row.
          .Append("UPDATE tbl_Wirkstoffe SET Wirkstoff=@Wirkstoff, WirkstoffEN=@WirkstoffEN, Einheit=@Einheit WHERE WirkstoffNr=@WirkstoffNr;")
          ' FROM DUAL lets the SELECT carry a WHERE clause without a real table, so the parameter
          ' row is inserted only when no row with that WirkstoffNr exists yet.
          .Append("INSERT INTO tbl_Wirkstoffe (WirkstoffNr, Wirkstoff, WirkstoffEN, Einheit) SELECT @WirkstoffNr, @Wirkstoff, @WirkstoffEN, @Einheit FROM DUAL")
          .Append(" WHERE NOT EXISTS (SELECT 1 FROM tbl_Wirkstoffe WHERE WirkstoffNr=@WirkstoffNr);")
        End With

        Return Sql.ToString

      End Get
    End Property

#End Region

  End Class

End Namespace
