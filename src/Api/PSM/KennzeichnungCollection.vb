' Writes Kennzeichnung entries keyed by KodeID to tbl_Kennzeichnungen on SQL Server or MySQL,
' choosing the branch from the connection's DatabaseType. MergeAsync is the path that can still be
' called. It opens the connection if needed and runs one parameterized upsert per item inside a
' single transaction. It adds the reported row counts into a MergeResult, and on any exception it
' shows the message, rolls back and returns an empty result. UpdateViaApiPsmAsync follows the same
' transaction pattern but updates only items whose KodeID already occurs in Items, and its
' Obsolete error flag makes any call to it fail to compile. The SQL text for each dialect comes
' from private properties.
#Region "   Imports "
Imports System.Text
Imports Atlas
Imports Atlas.Common
Imports Atlas.Quartier.Api.PSM
#End Region
Namespace Api.PSM
    ''' <summary>
    ''' Relies on the base class for Connection and Items; every write here needs Connection to
    ''' expose DatabaseType and the matching provider connection.
    ''' </summary>
    Public Class KennzeichnungCollection
        Inherits Thebe.KennzeichnungCollection
#Region "   Constructors "
        Public Sub New(ByVal Connection As Atlas.Connector.Connection)
            MyBase.New(Connection)
        End Sub
        Public Sub New(ByVal Connection As Atlas.Connector.Connection, ByVal ID As Integer)
            MyBase.New(Connection, ID)
        End Sub
#End Region ' Constructors
#Region "   Methods "
        ''' --- UpdateViaApiPsm -------------------------------------------------
        ''' <summary>
        ''' Updates the Database 
        ''' Jeder Eintrag (Verfahrens. etc) hat eine eindeutige Nummer
        ''' </summary>
        ''' ------------------------------------------------------------------------
        <Obsolete("Verwendung prüfen, nicht löschen.", True)>
        <DebuggerStepThrough>
        Public Async Function UpdateViaApiPsmAsync(ItemList As IEnumerable(Of KennzeichnungItem)) As Task(Of Integer)
            ' Null or empty input returns 0 before the connection is touched.
            If ItemList Is Nothing OrElse Not ItemList.Any Then Return 0

            Dim RecordsAffected As Integer = 0
            ' This inner join is deferred, so it runs when the loop below enumerates it. It keeps
            ' only incoming items whose KodeID is already in Items: input KodeIDs 1, 2, 3 against
            ' Items holding 2 and 3 yields updates for 2 and 3 only. A KodeID that occurs twice in
            ' Items makes its incoming item appear twice.
            Dim JoinItemList = From Q In ItemList
                               Join I In Me.Items On Q.KodeID Equals I.KodeID
                               Select Q
            Select Case Connection.DatabaseType
                Case DatabaseType.SQLServer
                    ' The connection is opened only when it is not already open, and it is left
                    ' open afterwards.
                    If Connection.SqlConnection.State <> ConnectionState.Open Then Connection.SqlConnection.Open()
                    Using SqlTransaction = Connection.SqlConnection.BeginTransaction()
                        Try
                            ' One command is reused for every item and bound to the transaction,
                            ' which SqlClient requires while a local transaction is pending on the
                            ' connection.
                            Using UpdateCommand As New Microsoft.Data.SqlClient.SqlCommand(UpdateCommandViaKodeID, Connection.SqlConnection, SqlTransaction)
                                For Each Item As Thebe.KennzeichnungItem In JoinItemList
                                    With UpdateCommand.Parameters
                                        ' Parameters are cleared for each item because
                                        ' AddWithValue would otherwise add a second parameter with
                                        ' the same name.
                                        .Clear()
                                        .AddWithValue("@Kennzeichnung", Item.Kennzeichnung)
                                        .AddWithValue("@Zusatz", Item.Zusatz)
                                        .AddWithValue("@KodeID", Item.KodeID)
                                    End With

                                    ' Adds the rows reported by each UPDATE, so two matched items
                                    ' that each change one row give 2.
                                    RecordsAffected += Await UpdateCommand.ExecuteNonQueryAsync
                                Next
                            End Using
                            SqlTransaction.Commit()
                        Catch ex As Exception
                            ' On any failure the rollback undoes every earlier update in the loop.
                            ' The count is reset so the caller sees 0 and not a partial total.
                            MessageBox.Show(ex.Message, Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            SqlTransaction.Rollback()
                            RecordsAffected = 0
                        End Try
                    End Using ' SqlTransaction
                Case DatabaseType.MySQL
                    If Connection.MySqlConnection.State <> ConnectionState.Open Then Connection.MySqlConnection.Open()
                    Using MySqlTransaction = Connection.MySqlConnection.BeginTransaction()
                        Try
                            Using UpdateCommand As New MySqlConnector.MySqlCommand(UpdateCommandViaKodeID, Connection.MySqlConnection, MySqlTransaction)
                                For Each Item As Thebe.KennzeichnungItem In JoinItemList
                                    With UpdateCommand.Parameters
                                        .Clear()
                                        .AddWithValue("@Kennzeichnung", Item.Kennzeichnung)
                                        .AddWithValue("@Zusatz", Item.Zusatz)
                                        .AddWithValue("@KodeID", Item.KodeID)
                                    End With

                                    RecordsAffected += Await UpdateCommand.ExecuteNonQueryAsync
                                Next
                            End Using
                            MySqlTransaction.Commit()
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            MySqlTransaction.Rollback()
                            RecordsAffected = 0
                        End Try
                    End Using ' MySqlTransaction
                Case Else
                    ' Any other database type returns -1, which sets it apart from 0, meaning
                    ' nothing was updated or the update failed.
                    Return -1
            End Select
            Return RecordsAffected
        End Function

        ''' <summary>
        ''' Fügt die Einträge ein oder aktualisiert sie.
        ''' </summary>
        Public Async Function MergeAsync(ItemList As IEnumerable(Of KennzeichnungItem)) As Task(Of MergeResult)
            ' An empty MergeResult is returned alike for empty input, an uninitialized connection,
            ' an unsupported database type and a rolled-back failure.
            Dim Result As New MergeResult
            If ItemList Is Nothing OrElse Not ItemList.Any Then Return Result
            If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Return Result

            Select Case Connection.DatabaseType
                Case DatabaseType.SQLServer
                    If Connection.SqlConnection.State <> ConnectionState.Open Then Connection.SqlConnection.Open()
                    Using SqlTransaction = Connection.SqlConnection.BeginTransaction()
                        Try
                            Using MergeCommand As New Microsoft.Data.SqlClient.SqlCommand(MergeCommandSql, Connection.SqlConnection, SqlTransaction)
                                ' Unlike the update path, there is no join against Items here, so
                                ' unknown KodeIDs are inserted.
                                For Each Item As Thebe.KennzeichnungItem In ItemList
                                    With MergeCommand.Parameters
                                        .Clear()
                                        ' Only KodeID and Zusatz are bound; Kennzeichnung is never
                                        ' written by the merge.
                                        .AddWithValue("@KodeID", Item.KodeID)
                                        .AddWithValue("@Zusatz", Item.Zusatz)
                                    End With

                                    ' Adds whatever row count the MERGE reports for this item's
                                    ' one-row source.
                                    Result.UpdatedOrInserted += Await MergeCommand.ExecuteNonQueryAsync
                                Next
                            End Using
                            SqlTransaction.Commit()
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            SqlTransaction.Rollback()
                            ' The fresh MergeResult discards counts from statements the rollback
                            ' has undone.
                            Result = New MergeResult
                        End Try
                    End Using ' SqlTransaction
                Case DatabaseType.MySQL
                    If Connection.MySqlConnection.State <> ConnectionState.Open Then Connection.MySqlConnection.Open()
                    Using MySqlTransaction = Connection.MySqlConnection.BeginTransaction()
                        Try
                            Using MergeCommand As New MySqlConnector.MySqlCommand(MergeCommandMySql, Connection.MySqlConnection, MySqlTransaction)
                                For Each Item As Thebe.KennzeichnungItem In ItemList
                                    With MergeCommand.Parameters
                                        .Clear()
                                        .AddWithValue("@KodeID", Item.KodeID)
                                        .AddWithValue("@Zusatz", Item.Zusatz)
                                    End With

                                    ' The MySQL command text holds two statements, and the value
                                    ' returned is their combined count. An existing KodeID is
                                    ' counted through the UPDATE and a new one through the INSERT.
                                    Result.UpdatedOrInserted += Await MergeCommand.ExecuteNonQueryAsync
                                Next
                            End Using
                            MySqlTransaction.Commit()
                        Catch ex As Exception
                            MessageBox.Show(ex.Message, Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            MySqlTransaction.Rollback()
                            Result = New MergeResult
                        End Try
                    End Using ' MySqlTransaction
                Case Else
                    Return Result
            End Select
            Return Result
        End Function

        ''' <summary>
        ''' Parameter names match those bound in UpdateViaApiPsmAsync; the Obsolete error flag
        ''' limits its use to that obsolete method.
        ''' </summary>
        <Obsolete("Verwendung prüfen, nicht löschen.", True)>
        Private ReadOnly Property UpdateCommandViaKodeID As String
            <DebuggerStepThrough>
            Get
                Dim SqlCode As New StringBuilder
                With SqlCode
                    .Append("UPDATE tbl_Kennzeichnungen SET ")
                    .Append("Kennzeichnung=@Kennzeichnung, Zusatz=@Zusatz")
                    .Append(" WHERE KodeID=@KodeID")
                End With
                Return SqlCode.ToString
            End Get
        End Property

        ''' <summary>
        ''' Die Insert-Anweisung für SQL.
        ''' </summary>
        <Obsolete("Use MergeCommandSql instead.", True)>
        Private ReadOnly Property InsertCommand As String
            Get
                ' A plain insert with the same two parameters as the merge, with no check for an
                ' existing KodeID.
                Dim SqlCode As New StringBuilder
                With SqlCode
                    .Append("INSERT INTO tbl_Kennzeichnungen (")
                    .Append("KodeID, Zusatz")
                    .Append(") VALUES (")
                    .Append("@KodeID, @Zusatz")
                    .Append(")")
                End With
                Return SqlCode.ToString
            End Get
        End Property

        ''' <summary>
        ''' The source is a single row built from the parameters. A match on KodeID updates only
        ''' Zusatz; otherwise KodeID and Zusatz are inserted. SQL Server requires the closing
        ''' semicolon after MERGE.
        ''' </summary>
        Private ReadOnly Property MergeCommandSql As String
            Get
                Dim SqlCode As New StringBuilder
                With SqlCode
                    .Append("MERGE INTO tbl_Kennzeichnungen AS target")
                    .Append(" USING (SELECT ")
                    .Append("@KodeID AS KodeID, @Zusatz AS Zusatz")
                    .Append(") AS source")
                    .Append(" ON target.KodeID=source.KodeID")
                    .Append(" WHEN MATCHED THEN ")
                    .Append("UPDATE SET ")
                    .Append("target.Zusatz=source.Zusatz")
                    .Append(" WHEN NOT MATCHED THEN ")
                    .Append("INSERT (")
                    ' Cnst.SqlSeparatorBreak joins the column names here and in the values list
                    ' below, so it must form a valid list separator.
                    .Append("KodeID" & Cnst.SqlSeparatorBreak & "Zusatz")
                    .Append(") VALUES (")
                    .Append("source.KodeID" & Cnst.SqlSeparatorBreak & "source.Zusatz")
                    .Append(");")
                End With
                Return SqlCode.ToString
            End Get
        End Property

        ''' <summary>
        ''' Stands in for MERGE with two statements in one text. The UPDATE runs first, so an
        ''' existing row gets the new Zusatz. The INSERT then adds a row only when no row with that
        ''' KodeID exists, so a new row is not touched again by the update.
        ''' </summary>
        Private ReadOnly Property MergeCommandMySql As String
            Get
                Dim SqlCode As New StringBuilder
                With SqlCode
                    .Append("UPDATE tbl_Kennzeichnungen SET Zusatz=@Zusatz WHERE KodeID=@KodeID;")
                    ' SELECT from DUAL supplies a one-row source so the WHERE NOT EXISTS guard can
                    ' decide whether the insert happens at all.
                    .Append("INSERT INTO tbl_Kennzeichnungen (KodeID, Zusatz) SELECT @KodeID, @Zusatz FROM DUAL")
                    .Append(" WHERE NOT EXISTS (SELECT 1 FROM tbl_Kennzeichnungen WHERE KodeID=@KodeID);")
                End With
                Return SqlCode.ToString
            End Get
        End Property

#End Region ' Methods

    End Class ' KennzeichnungCollection
End Namespace ' Thebe.Api.PSM
