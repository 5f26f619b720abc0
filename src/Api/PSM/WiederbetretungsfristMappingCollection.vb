' Brings the rows of tbl_Mapping_Fristen into line with a supplied list of MittelID/FristID pairs.
' MergeAsync reloads the collection and finds loaded entries that the list lacks and that meet the
' removal filter. It deletes those, then inserts each list pair not yet stored, all inside one
' transaction on either SQL Server or MySQL. The three private properties supply the SQL text: one
' delete used by both databases, plus an insert-if-missing statement for each database. The
' returned MergeResult sums the affected-row counts, or is empty when the transaction fails.
Imports Atlas
Imports Atlas.Common
Imports Atlas.Functions

Namespace Api.PSM
    Public Class WiederbetretungsfristMappingCollection
        Inherits Thebe.WiederbetretungsfristMappingCollection


        Public Sub New(Connection As Atlas.Connector.Connection)
            MyBase.New(Connection)
        End Sub
        Public Sub New(Connection As Atlas.Connector.Connection, NurVerwendbar As Boolean)
            MyBase.New(Connection, NurVerwendbar)
        End Sub

        ''' <summary>
        ''' Passes False as the NurVerwendbar argument, matching the four-argument form with that
        ''' flag off.
        ''' </summary>
        Public Sub New(Connection As Atlas.Connector.Connection, MittelID As Integer)
            MyBase.New(Connection, False, MittelID)
        End Sub

        Public Sub New(Connection As Atlas.Connector.Connection, NurVerwendbar As Boolean, MittelID As Integer)
            MyBase.New(Connection, NurVerwendbar, MittelID)
        End Sub

        <DebuggerStepThrough>
        Public Async Function MergeAsync(ItemList As IEnumerable(Of Atlas.Quartier.Wiederbetretungsfrist)) As Task(Of Atlas.Quartier.Api.PSM.MergeResult)
            Dim Result As New Atlas.Quartier.Api.PSM.MergeResult

            ' A Nothing or empty list returns a zero result without opening the database, so no
            ' rows are deleted even when stored mappings exist.
            If ItemList Is Nothing OrElse Not ItemList.Any Then
                Return Result
            End If

            ' Refreshes Items from the database first, so the deletion set is computed against
            ' current rows rather than a stale load.
            Me.Reload()

            ' The anonymous types use Key fields, so the join compares MittelID and FristID by
            ' value. With loaded (1,10) and (1,11) and a list holding only (1,10), (1,11) has an
            ' empty group and is deleted if it is Verwendbar and its AnwendungID contains "/".
            ' Otherwise it is kept. The query is lazy and is re-enumerated by Count, the debug
            ' form and the delete loop.
            Dim DeletableItems As IEnumerable(Of Atlas.Quartier.Wiederbetretungsfrist) =
                Me.Items.
                GroupJoin(ItemList,
                          Function(q) New With {Key q.MittelID, Key q.FristID},
                          Function(i) New With {Key i.MittelID, Key i.FristID},
                          Function(q, e) New With {q, .Grp = e}).
                Where(Function(e) Not e.Grp.Any AndAlso
                      e.q.Verwendbar AndAlso
                      e.q.AnwendungID.Contains("/")).
                Select(Function(e) e.q)

            ' The form is created with the deletable set and its count, then disposed immediately
            ' by the Using block.
            Using New frm_ListDebug(DeletableItems, "DeletableItems: " & DeletableItems.Count & " | " & GetMethodName(), True, False)
            End Using

            Select Case Me.Connection.DatabaseType
                Case Atlas.DatabaseType.SQLServer

                    ' Opens the connection only if it is not already open, and leaves it open
                    ' afterwards.
                    With Me.Connection.SqlConnection
                        If .State <> ConnectionState.Open Then
                            .Open()
                        End If
                    End With

                    ' One transaction covers both the deletes and the inserts, so either all
                    ' changes commit or none do.
                    Using Transaction As Microsoft.Data.SqlClient.SqlTransaction = Me.Connection.SqlConnection.BeginTransaction
                        Try
                            ' A single command is reused for every statement. The parameters are
                            ' cleared per item so that the @MittelID and @FristID names are never
                            ' added twice.
                            Using DeleteMergeCommand As New Microsoft.Data.SqlClient.SqlCommand(String.Empty, Me.Connection.SqlConnection, Transaction)
                                With DeleteMergeCommand
                                    For Each Item As Atlas.Quartier.Wiederbetretungsfrist In DeletableItems
                                        With .Parameters
                                            .Clear()
                                            .AddWithValue("@MittelID", Item.MittelID)
                                            .AddWithValue("@FristID", Item.FristID)
                                        End With

                                        .CommandText = Me.DeleteMergeCommand

                                        ' ExecuteNonQueryAsync returns the affected-row count, so
                                        ' each successful delete adds 1 and a row that no longer
                                        ' exists adds 0.
                                        Result.Deleted += Await .ExecuteNonQueryAsync

                                    Next

                                    ' Every list item runs through the merge. Pairs already stored
                                    ' affect no rows, so UpdatedOrInserted counts only newly
                                    ' inserted pairs.
                                    For Each Item As Atlas.Quartier.Wiederbetretungsfrist In ItemList
                                        With .Parameters
                                            .Clear()
                                            .AddWithValue("@MittelID", Item.MittelID)
                                            .AddWithValue("@FristID", Item.FristID)
                                        End With

                                        .CommandText = MergeCommandSql

                                        Result.UpdatedOrInserted += Await .ExecuteNonQueryAsync

                                    Next
                                End With
                            End Using
                            Transaction.Commit()
                        Catch ex As Exception
                            ' After the message box, the rollback undoes every delete and insert
                            ' made so far. Result is replaced so that partial counts from before
                            ' the failure are not returned.
                            MessageBox.Show(ex.Message, GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Transaction.Rollback()
                            Result = New Atlas.Quartier.Api.PSM.MergeResult
                        End Try
                    End Using

                ' The MySQL path follows the same open, delete and insert sequence, differing only
                ' in the client types and the insert statement.
                Case Atlas.DatabaseType.MySQL
                    With Me.Connection.MySqlConnection
                        If .State <> ConnectionState.Open Then
                            .Open()
                        End If
                    End With

                    Using Transaction As MySqlConnector.MySqlTransaction = Me.Connection.MySqlConnection.BeginTransaction
                        Try
                            Using DeleteMergeCommand As New MySqlConnector.MySqlCommand(String.Empty, Me.Connection.MySqlConnection, Transaction)
                                With DeleteMergeCommand
                                    For Each Item As Atlas.Quartier.Wiederbetretungsfrist In DeletableItems
                                        With .Parameters
                                            .Clear()
                                            .AddWithValue("@MittelID", Item.MittelID)
                                            .AddWithValue("@FristID", Item.FristID)
                                        End With

                                        .CommandText = Me.DeleteMergeCommand

                                        Result.Deleted += Await .ExecuteNonQueryAsync

                                    Next

                                    For Each Item As Atlas.Quartier.Wiederbetretungsfrist In ItemList
                                        With .Parameters
                                            .Clear()
                                            .AddWithValue("@MittelID", Item.MittelID)
                                            .AddWithValue("@FristID", Item.FristID)
                                        End With

                                        ' MySQL has no MERGE statement, so it uses an INSERT
                                        ' guarded by NOT EXISTS instead.
                                        .CommandText = MergeCommandMySql

                                        Result.UpdatedOrInserted += Await .ExecuteNonQueryAsync

                                    Next
                                End With
                            End Using
                            Transaction.Commit()
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Transaction.Rollback()
                            Result = New Atlas.Quartier.Api.PSM.MergeResult
                        End Try
                    End Using

            End Select

            Return Result

        End Function

        ''' <summary>
        ''' Deletes by the composite key, so at most the rows for one MittelID/FristID pair are
        ''' removed per execution.
        ''' </summary>
        Private ReadOnly Property DeleteMergeCommand As String
            Get
                Dim Sql As New Text.StringBuilder
                With Sql
                    .Append("DELETE FROM tbl_Mapping_Fristen")

                    .Append(" WHERE MittelID=@MittelID AND FristID=@FristID")
                End With
                Return Sql.ToString
            End Get
        End Property

        ''' <summary>
        ''' The MERGE has only a WHEN NOT MATCHED branch, so existing rows are left unchanged and
        ''' only missing pairs are inserted.
        ''' </summary>
        Private ReadOnly Property MergeCommandSql As String
            Get
                Dim Sql As New Text.StringBuilder
                With Sql
                    .Append("MERGE INTO tbl_Mapping_Fristen AS target")
                    .Append(" USING (SELECT ")
                    .Append("@MittelID AS MittelID" & Cnst.SqlSeparatorBreak &
                            "@FristID AS FristID")
                    .Append(") AS source")
                    .Append(" ON target.MittelID=source.MittelID AND target.FristID=source.FristID")

                    .Append(" WHEN NOT MATCHED THEN ")
                    .Append("INSERT (")
                    .Append("MittelID" & Cnst.SqlSeparatorBreak &
                            "FristID")
                    .Append(") VALUES (")
                    .Append("source.MittelID" & Cnst.SqlSeparatorBreak &
                            "source.FristID")
                    ' SQL Server requires a MERGE statement to end with a semicolon.
                    .Append(");")
                End With
                Return Sql.ToString
            End Get
        End Property

        ''' <summary>
        ''' Selecting the parameters FROM DUAL gives a one-row source that the WHERE NOT EXISTS can
        ''' filter away. Each parameter appears twice in the text but is bound once by name.
        ''' </summary>
        Private ReadOnly Property MergeCommandMySql As String
            Get
                Dim Sql As New Text.StringBuilder
                With Sql
                    .Append("INSERT INTO tbl_Mapping_Fristen (MittelID, FristID) SELECT @MittelID, @FristID FROM DUAL")
                    .Append(" WHERE NOT EXISTS (SELECT 1 FROM tbl_Mapping_Fristen WHERE MittelID=@MittelID AND FristID=@FristID);")
                End With
                Return Sql.ToString
            End Get
        End Property


    End Class
End Namespace
