Imports System.Text
Imports Atlas
Imports Atlas.Common
Imports Atlas.Connector
Imports Atlas.Functions
Imports Atlas.Quartier
Imports Atlas.Quartier.Api.PSM

Namespace Api.PSM

    ''' <summary>
    ''' Adds merging of protective-equipment assignments for SQL Server and MySQL to the base
    ''' collection.
    ''' </summary>
    Public Class SchutzausruestungMappingCollection
        Inherits Thebe.SchutzausruestungMappingCollection

#Region "Constructor"

        ''' <summary>
        ''' Initializes a new instance of the <see cref="SchutzausruestungMappingCollection"/> class.
        ''' </summary>
        ''' <param name="Connection">The <see cref="Connection"/> to the database.</param>
        Public Sub New(ByVal Connection As Connection)
            MyBase.New(Connection)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="SchutzausruestungMappingCollection"/> class.
        ''' Optionally fills the collection with items if <see cref="NurVerwendbar"/> is set to <see langword="true"/>.
        ''' </summary>
        ''' <param name="Connection">The <see cref="Connection"/> to the database.</param>
        ''' <param name="NurVerwendbar">Determines whether all items or just those, having <see cref="Verwendbar"/> set to <see langword="true"/>
        ''' and having <see cref="Anwendung.AnwendungID"/> containing the path separator of ("/") are retrieved.</param>
        Public Sub New(ByVal Connection As Connection, ByVal NurVerwendbar As Boolean)
            MyBase.New(Connection, NurVerwendbar)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="SchutzausruestungMappingCollection"/> class.
        ''' </summary>
        ''' <param name="Connection">The <see cref="Connection"/> to the database.</param>
        ''' <param name="MittelID">The ID of the <see cref="Mittel"/> that is used by the items of the collection.</param>
        Public Sub New(ByVal Connection As Connection, ByVal MittelID As Integer)
            ' This overload always passes NurVerwendbar as False to the base constructor.
            MyBase.New(Connection, False, MittelID)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="SchutzausruestungMappingCollection"/> class.
        ''' Optionally fills the collection with items if <see cref="NurVerwendbar"/> is set to <see langword="true"/>.
        ''' </summary>
        ''' <param name="Connection">The <see cref="Connection"/> to the database.</param>
        ''' <param name="MittelID">The ID of the <see cref="Mittel"/> that is used by the items of the collection.</param>
        ''' <param name="NurVerwendbar">Determines whether all items or just those, having <see cref="Verwendbar"/> set to <see langword="true"/>
        ''' and having <see cref="Anwendung.AnwendungID"/> containing the path separator of ("/") are retrieved.</param>
        Public Sub New(ByVal Connection As Connection, ByVal NurVerwendbar As Boolean, ByVal MittelID As Integer)
            MyBase.New(Connection, NurVerwendbar, MittelID)
        End Sub

#End Region ' Constructor

#Region "Methods"

        ''' <summary>
        ''' Merges the records specified in the provided <paramref name="ItemList"/> into the database and the <see cref="Items"/> collection.
        ''' </summary>
        ''' <param name="ItemList">The list of items to merge.</param>
        ''' <returns>The <see cref="MergeResult"/>.</returns>
        <DebuggerStepThrough>
        Public Overloads Async Function MergeAsync(ByVal ItemList As IEnumerable(Of Schutzausruestung)) As Task(Of MergeResult)

            Dim mr As New MergeResult

            ' A null or empty list returns an empty result before anything is reloaded or deleted,
            ' so passing no items never clears existing mappings.
            If (ItemList Is Nothing) OrElse (Not ItemList.Any) Then
                Return mr
            End If

            ' Reloading first makes the delete candidates reflect the rows currently in the
            ' database rather than whatever Items held before.
            Me.Reload()

            ' Rows are matched on the pair MittelID and SchutzID. A row is deleted only if it has
            ' no match in ItemList, is Verwendbar, and its AnwendungID contains "/". Unmatched
            ' rows failing either condition are kept. The query is deferred, so it is evaluated
            ' against Items again each time it is enumerated.
            Dim DeletableItems = (From q In Me.Items
                                  Group Join i In ItemList
                                           On q.MittelID Equals i.MittelID And q.SchutzID Equals i.SchutzID
                                           Into Grp = Group
                                  Where (Not Grp.Any) AndAlso q.Verwendbar AndAlso q.AnwendungID.Contains("/")
                                  Select q)

            Using listDebug As New frm_ListDebug(DeletableItems,
                                                 "DeletableItems: " & DeletableItems.Count & " | " & GetMethodName(),
                                                 True,
                                                 False)
            End Using

            Using listDebug2 As New frm_ListDebug(ItemList,
                                                  "ItemList: " & ItemList.Count & " | " & GetMethodName(),
                                                  True,
                                                  False)
            End Using

            ' Any other database type falls through and returns an empty result.
            Select Case Me.Connection.DatabaseType
                Case DatabaseType.SQLServer

                    With Me.Connection.SqlConnection
                        ' The connection is opened only when not already open and is not closed
                        ' here afterwards.
                        If .State <> ConnectionState.Open Then .Open()
                    End With

                    ' Deletes and merges share one transaction, so they are committed or rolled
                    ' back together.
                    Using t As Microsoft.Data.SqlClient.SqlTransaction = Me.Connection.SqlConnection.BeginTransaction

                        Try

                            ' One command is reused for every row. Its parameters are cleared on
                            ' each pass so only the current pair is bound.
                            Using Cmd As New Microsoft.Data.SqlClient.SqlCommand(String.Empty,
                                                                                 Me.Connection.SqlConnection,
                                                                                 t)

                                With Cmd

                                    ' All deletes run before any merge. Every pair in ItemList is
                                    ' merged, including pairs that were already stored.
                                    For Each Item As Schutzausruestung In DeletableItems
                                        With .Parameters
                                            .Clear()
                                            .AddWithValue("@MittelID", Item.MittelID)
                                            .AddWithValue("@SchutzID", Item.SchutzID)
                                        End With

                                        .CommandText = Me.DeleteMergeCommand
                                        mr.Deleted += Await .ExecuteNonQueryAsync
                                    Next

                                    For Each e In ItemList
                                        With .Parameters
                                            .Clear()
                                            .AddWithValue("@MittelID", e.MittelID)
                                            .AddWithValue("@SchutzID", e.SchutzID)
                                        End With

                                        ' The MERGE only inserts when the pair is missing, so
                                        ' existing pairs add 0. For example, three pairs with two
                                        ' already stored add 1 to UpdatedOrInserted.
                                        .CommandText = Me.MergeCommandSql
                                        mr.UpdatedOrInserted += Await .ExecuteNonQueryAsync
                                    Next

                                End With

                            End Using

                            t.Commit()

                        Catch exc As Exception
                            ' The exception is shown and the transaction rolled back, but it is
                            ' not rethrown, so the caller receives a MergeResult with zero counts.
                            MessageBox.Show(exc.Message, GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            t.Rollback()
                            mr = New MergeResult
                        End Try

                    End Using

                Case DatabaseType.MySQL

                    With Me.Connection.MySqlConnection
                        If .State <> ConnectionState.Open Then .Open()
                    End With

                    Using t As MySqlConnector.MySqlTransaction = Me.Connection.MySqlConnection.BeginTransaction
                        Try

                            Using Cmd As New MySqlConnector.MySqlCommand(String.Empty,
                                                                         Me.Connection.MySqlConnection,
                                                                         t)

                                With Cmd

                                    ' Same order as the SQL Server branch: deletes first, then one
                                    ' merge per pair, all in one transaction.
                                    For Each Item As Schutzausruestung In DeletableItems
                                        With .Parameters
                                            .Clear()
                                            .AddWithValue("@MittelID", Item.MittelID)
                                            .AddWithValue("@SchutzID", Item.SchutzID)
                                        End With

                                        .CommandText = Me.DeleteMergeCommand
                                        mr.Deleted += Await .ExecuteNonQueryAsync
                                    Next

                                    For Each e In ItemList
                                        With .Parameters
                                            .Clear()
                                            .AddWithValue("@MittelID", e.MittelID)
                                            .AddWithValue("@SchutzID", e.SchutzID)
                                        End With

                                        .CommandText = Me.MergeCommandMySql
                                        mr.UpdatedOrInserted += Await .ExecuteNonQueryAsync
                                    Next

                                End With

                            End Using

                            t.Commit()

                        Catch exc As Exception
                            ' As in the SQL Server branch, the error is shown, the transaction
                            ' rolled back, and the zero result returned without rethrowing.
                            MessageBox.Show(exc.Message, GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            t.Rollback()
                            mr = New MergeResult
                        End Try

                    End Using

            End Select

            Return mr

        End Function

#End Region ' Methods

#Region "SQL-Commands"

        ''' <summary>
        ''' Deletes by the composite key. The parameter names must match the ones bound in
        ''' MergeAsync.
        ''' </summary>
        Private ReadOnly Property DeleteMergeCommand() As String
            Get
                Dim sb As New StringBuilder

                With sb

                    .Append("DELETE FROM tbl_Mapping_Schutzausruestung")
                    .Append(" WHERE MittelID=@MittelID AND SchutzID=@SchutzID")

                    Return .ToString

                End With

            End Get
        End Property

        ''' <summary>
        ''' The source row is built from the two parameters. There is no WHEN MATCHED branch, so a
        ''' stored pair is left unchanged and counts as 0 rows.
        ''' </summary>
        Private ReadOnly Property MergeCommandSql As String
            Get

                Dim sb As New StringBuilder

                With sb
                    .Append("MERGE INTO tbl_Mapping_Schutzausruestung AS target")
                    .Append(" USING (SELECT ")
                    .Append("@MittelID AS MittelID" & Cnst.SqlSeparatorBreak & "@SchutzID AS SchutzID")
                    .Append(") AS source")
                    .Append(" ON target.MittelID=source.MittelID AND target.SchutzID=source.SchutzID")
                    .Append(" WHEN NOT MATCHED THEN ")
                    .Append("INSERT (")
                    .Append("MittelID" & Cnst.SqlSeparatorBreak & "SchutzID")
                    .Append(") VALUES (")
                    .Append("source.MittelID" & Cnst.SqlSeparatorBreak & "source.SchutzID")
                    .Append(");")

                    Return .ToString
                End With

            End Get
        End Property

        Private ReadOnly Property MergeCommandMySql As String
            Get

                Dim sb As New StringBuilder

                With sb
                    .Append("INSERT INTO tbl_Mapping_Schutzausruestung (MittelID, SchutzID) SELECT @MittelID, @SchutzID FROM DUAL")
                    .Append(" WHERE NOT EXISTS (SELECT 1 FROM tbl_Mapping_Schutzausruestung WHERE MittelID=@MittelID AND SchutzID=@SchutzID);")
                    Return .ToString

                End With

            End Get
        End Property

#End Region ' SQL-Commands

    End Class

End Namespace
