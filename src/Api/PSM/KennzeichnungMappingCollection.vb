' Synchronises the mapping table tbl_Mapping_Kennzeichnungen with a supplied list of Kennzeichnung
' items, on either SQL Server or MySQL. MergeAsync first reloads the inherited Items from the
' database and works out which loaded rows are absent from the list. Within one transaction it
' then deletes those rows and inserts each list pair that is not yet stored. The SQL text comes
' from three private properties: one delete shared by both engines and one insert-if-missing
' statement per engine. Affected-row counts are gathered in a MergeResult, which is replaced by a
' fresh instance if anything fails and the transaction is rolled back.
Imports Atlas
Imports Atlas.Common
Imports Atlas.Connector
Imports Atlas.Quartier
Imports Atlas.Quartier.Api.PSM
Imports Atlas.Quartier.Kennzeichnung

Namespace Api.PSM
    ''' <summary>
    ''' Adds the merge logic on top of the base collection; Items, Reload and Connection come from
    ''' Thebe.KennzeichnungMappingCollection.
    ''' </summary>
    Public Class KennzeichnungMappingCollection : Inherits Thebe.KennzeichnungMappingCollection

        Public Sub New(ByVal Connection As Connection)
            MyBase.New(Connection)
        End Sub

        ''' <summary>
        ''' NurVerwendbar is passed unchanged to the base constructor.
        ''' </summary>
        Public Sub New(ByVal Connection As Connection, NurVerwendbar As Boolean)
            MyBase.New(Connection, NurVerwendbar)
        End Sub

#Region "Merge"
        ''' <inheritdoc />
        ''' <remarks>Resync mit aktuellem Zustand in der Datenbank</remarks>
        <DebuggerStepThrough>
        Public Async Function MergeAsync(ItemList As IEnumerable(Of Kennzeichnung)) As Task(Of MergeResult)

            ' Starts as a fresh MergeResult and is returned as is for a null or empty list, for a
            ' database type other than the two handled, or after a failed transaction.
            Dim result As New MergeResult

            If ItemList IsNot Nothing AndAlso ItemList.Any Then

                ' Reload refreshes Items so the comparison below runs against the current database
                ' state rather than whatever was loaded earlier.
                Me.Reload()

                'Alle Mittel und Kennzeichnungen löschen, welche nach TEMP verschoben wurden
                Dim DeletableItems = (From q In Items
                                      Group Join i In ItemList On q.MittelID Equals i.MittelID And q.KennzeichnungID Equals i.KennzeichnungID Into Grp = Group
                                      Where Not Grp.Any AndAlso q.Verwendbar AndAlso q.AnwendungID.Contains("/")).Select(Function(q) q.q)

                ' DeletableItems is a deferred query: Count here runs it, and the delete loop runs
                ' it again against Items, so Items must not change in between. A loaded row
                ' qualifies only when no list item has the same MittelID and KennzeichnungID pair,
                ' it is Verwendbar, and its AnwendungID contains a slash. For example, loaded
                ' pairs (1,5) and (2,7) checked against a list holding only (1,5) leave (2,7) for
                ' deletion if its other two conditions hold.
                Using New frm_ListDebug(DeletableItems, $"DeletableItems: {DeletableItems.Count} | {Atlas.Functions.Atlas.GetMethodName()}", True, False) : End Using
                Using New frm_ListDebug(ItemList, $"ItemList: {ItemList.Count} | {Atlas.Functions.Atlas.GetMethodName()}", True, False) : End Using

                'Delete
                Select Case Connection.DatabaseType

                    Case DatabaseType.SQLServer

                        With Connection.SqlConnection
                            ' The connection is opened only if needed and is left open afterwards;
                            ' BeginTransaction below requires an open connection.
                            If .State <> ConnectionState.Open Then .Open()
                        End With

                        'Transaction
                        Using Tran As Microsoft.Data.SqlClient.SqlTransaction = Connection.SqlConnection.BeginTransaction
                            Try
                                ' One command object is reused for every statement and is bound to
                                ' Tran, so all deletes and inserts commit or roll back together.
                                Using CMD As New Microsoft.Data.SqlClient.SqlCommand(String.Empty, Connection.SqlConnection, Tran)
                                    With CMD

                                        'Delete
                                        For Each Item As Atlas.Quartier.Kennzeichnung In DeletableItems

                                            With .Parameters
                                                ' Parameters are cleared on each pass because the
                                                ' same command is reused; adding without clearing
                                                ' would duplicate the parameter names.
                                                .Clear()
                                                .AddWithValue("@MittelID", Item.MittelID)
                                                .AddWithValue("@KennzeichnungID", Item.KennzeichnungID)
                                            End With

                                            .CommandText = DeleteMergeCommand
                                            ' Adds the affected-row count: 0 if no row matched, or
                                            ' more than 1 if the table held the pair several
                                            ' times.
                                            result.Deleted += Await .ExecuteNonQueryAsync()

                                        Next

                                        'Update or Insert Single Items
                                        For Each Item As Atlas.Quartier.Kennzeichnung In ItemList

                                            With .Parameters
                                                .Clear()
                                                .AddWithValue("@MittelID", Item.MittelID)
                                                .AddWithValue("@KennzeichnungID", Item.KennzeichnungID)
                                            End With

                                            .CommandText = MergeCommandSql
                                            ' With the insert-only MERGE this adds 1 for a missing
                                            ' pair and 0 for one already stored. For example, a
                                            ' list of three pairs with one already present adds 2.
                                            ' A pair repeated within ItemList is inserted once,
                                            ' because the later pass sees the row inside the same
                                            ' transaction.
                                            result.UpdatedOrInserted += Await .ExecuteNonQueryAsync()

                                        Next

                                    End With
                                End Using

                                ' Commit happens only after both loops finish, so deletions are
                                ' never kept without the matching inserts.
                                Tran.Commit()
                            Catch ex As Exception
                                ' Any error is shown to the user and the whole batch is undone.
                                ' The counts are also discarded, so the caller sees zero work
                                ' rather than partial numbers.
                                MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Tran.Rollback()
                                result = New MergeResult
                            End Try
                        End Using

                    ' Same sequence as the SQL Server branch but with MySqlConnector types; only
                    ' the insert statement differs.
                    Case DatabaseType.MySQL

                        With Connection.MySqlConnection
                            If .State <> ConnectionState.Open Then .Open()
                        End With

                        'Transaction
                        Using Tran As MySqlConnector.MySqlTransaction = Connection.MySqlConnection.BeginTransaction
                            Try
                                Using CMD As New MySqlConnector.MySqlCommand(String.Empty, Connection.MySqlConnection, Tran)
                                    With CMD

                                        'Delete
                                        For Each Item As Atlas.Quartier.Kennzeichnung In DeletableItems

                                            With .Parameters
                                                .Clear()
                                                .AddWithValue("@MittelID", Item.MittelID)
                                                .AddWithValue("@KennzeichnungID", Item.KennzeichnungID)
                                            End With

                                            .CommandText = DeleteMergeCommand
                                            result.Deleted += Await .ExecuteNonQueryAsync()

                                        Next

                                        'Update or Insert Single Items
                                        For Each Item As Atlas.Quartier.Kennzeichnung In ItemList

                                            With .Parameters
                                                .Clear()
                                                .AddWithValue("@MittelID", Item.MittelID)
                                                .AddWithValue("@KennzeichnungID", Item.KennzeichnungID)
                                            End With

                                            ' MergeCommandMySql references each parameter twice,
                                            ' and both uses bind to the one value added above.
                                            .CommandText = MergeCommandMySql
                                            result.UpdatedOrInserted += Await .ExecuteNonQueryAsync()

                                        Next

                                    End With
                                End Using

                                Tran.Commit()
                            Catch ex As Exception
                                MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Tran.Rollback()
                                result = New MergeResult
                            End Try
                        End Using

                End Select

            End If

            Return result

        End Function

#Region "Commands"

        ''' <summary>
        ''' Removes every row with the given pair; both engines share it because the syntax is
        ''' identical.
        ''' </summary>
        Private ReadOnly Property DeleteMergeCommand As String
            Get
                Dim CmdText As New Text.StringBuilder
                With CmdText
                    .Append($"DELETE FROM tbl_Mapping_Kennzeichnungen")
                    .Append($" WHERE MittelID=@MittelID AND KennzeichnungID=@KennzeichnungID")
                    Return .ToString
                End With
            End Get
        End Property

        ''' <summary>
        ''' SQL Server MERGE with only a WHEN NOT MATCHED branch: an existing row is left untouched
        ''' and only a missing pair is inserted, so despite the counter's name nothing is ever
        ''' updated. Cnst.SqlSeparatorBreak sits between the two column items in each list. The
        ''' trailing semicolon is required because SQL Server demands that MERGE be terminated.
        ''' </summary>
        Private ReadOnly Property MergeCommandSql As String
            Get
                Dim sbu As New Text.StringBuilder
                With sbu

                    .Append("MERGE INTO tbl_Mapping_Kennzeichnungen AS target")
                    .Append($" USING (SELECT ")
                    .Append("@MittelID AS MittelID" & Cnst.SqlSeparatorBreak &
                            "@KennzeichnungID AS KennzeichnungID")
                    .Append($") AS source")

                    .Append($" ON target.MittelID=source.MittelID AND target.KennzeichnungID=source.KennzeichnungID")

                    .Append($" WHEN NOT MATCHED THEN ")

                    .Append("INSERT (")
                    .Append("MittelID" & Cnst.SqlSeparatorBreak &
                            "KennzeichnungID")
                    .Append($") VALUES (")
                    .Append("source.MittelID" & Cnst.SqlSeparatorBreak &
                            "source.KennzeichnungID")
                    .Append($");")

                    Return .ToString

                End With
            End Get
        End Property

        ''' <summary>
        ''' MySQL has no MERGE, so a conditional INSERT ... SELECT from DUAL adds the row only when
        ''' no row with the pair exists, giving 0 or 1 affected rows.
        ''' </summary>
        Private ReadOnly Property MergeCommandMySql As String
            Get
                Dim sbu As New Text.StringBuilder
                With sbu
                    .Append("INSERT INTO tbl_Mapping_Kennzeichnungen (MittelID, KennzeichnungID) SELECT @MittelID, @KennzeichnungID FROM DUAL")
                    .Append(" WHERE NOT EXISTS (SELECT 1 FROM tbl_Mapping_Kennzeichnungen WHERE MittelID=@MittelID AND KennzeichnungID=@KennzeichnungID);")
                    Return .ToString
                End With
            End Get
        End Property

#End Region
#End Region

    End Class
End Namespace
