' Writes a batch of items into tbl_Fristen as an upsert keyed by KodeID, in one transaction on SQL
' Server or MySQL depending on the connection's database type. MergeAsync opens the connection if
' needed and runs one parameterized statement per item through a single reused command. It sums
' the affected rows and commits at the end. On any exception it shows the message, rolls back and
' returns an empty result. SQL Server gets a MERGE statement and MySQL an UPDATE followed by a
' guarded INSERT.
Option Explicit On
Option Infer Off
Option Strict On

Imports Atlas.Common.Cnst

Namespace Api.PSM

  Public Class WiederbetretungsfristCollection

    Inherits Thebe.WiederbetretungsfristCollection

#Region "Fields"

    ''' <summary>
    ''' Hides the inherited ID from callers of this class, while the second constructor still hands
    ''' ID to the base.
    ''' </summary>
    Private Shadows Property ID As Integer

#End Region

#Region "Constructor"

    Public Sub New(ByVal Connection As Atlas.Connector.Connection)
      MyBase.New(Connection)
    End Sub

    Public Sub New(ByVal Connection As Atlas.Connector.Connection, ByVal ID As Integer)
      MyBase.New(Connection, ID)
    End Sub

#End Region

#Region "Methods"

    Public Async Function MergeAsync(ByVal ItemList As IEnumerable(Of Thebe.WiederbetretungsfristItem)) As Task(Of Atlas.Quartier.Api.PSM.MergeResult)
      Dim Result As New Atlas.Quartier.Api.PSM.MergeResult
      ' A null or empty list or an uninitialized connection returns a zero result without touching
      ' the database.
      If ItemList Is Nothing OrElse Not ItemList.Any Then Return Result
      If Connection Is Nothing OrElse Not Connection.ConnectionInitialized Then Return Result
      ' Any other database type returns the empty result.
      Select Case Connection.DatabaseType
        Case Atlas.DatabaseType.SQLServer
          With Connection.SqlConnection
            ' The connection is opened only if it is not already open, and it stays open after the
            ' method returns.
            If .State <> ConnectionState.Open Then .Open()
          End With
          Using Transaction As Microsoft.Data.SqlClient.SqlTransaction = Connection.SqlConnection.BeginTransaction
            Try
              Using cmd As New Microsoft.Data.SqlClient.SqlCommand(MergeCommandSql, Connection.SqlConnection, Transaction)
                With cmd
                  For Each Item As Thebe.WiederbetretungsfristItem In ItemList
                    With .Parameters
                      ' The same command is reused for every item, so the parameters are cleared
                      ' first; otherwise AddWithValue would add a second @KodeID and @Zusatz.
                      .Clear()
                      .AddWithValue("@KodeID", Item.KodeID)
                      .AddWithValue("@Zusatz", Item.Zusatz)
                    End With
                    ' For MERGE each item counts once, whether its row was updated or inserted.
                    Result.UpdatedOrInserted += Await .ExecuteNonQueryAsync
                  Next
                End With
              End Using
              Transaction.Commit()
            Catch Ex As Exception
              MessageBox.Show(Ex.Message, Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
              Transaction.Rollback()
              ' Counts from items that ran before the failure are discarded, because the rollback
              ' undid them.
              Result = New Atlas.Quartier.Api.PSM.MergeResult
            End Try
          End Using
        Case Atlas.DatabaseType.MySQL
          With Connection.MySqlConnection
            If .State <> ConnectionState.Open Then .Open()
          End With
          Using Transaction As MySqlConnector.MySqlTransaction = Connection.MySqlConnection.BeginTransaction
            Try
              Using cmd As New MySqlConnector.MySqlCommand(MergeCommandMySql, Connection.MySqlConnection, Transaction)
                With cmd
                  For Each Item As Thebe.WiederbetretungsfristItem In ItemList
                    With .Parameters
                      .Clear()
                      .AddWithValue("@KodeID", Item.KodeID)
                      .AddWithValue("@Zusatz", Item.Zusatz)
                    End With
                    ' The MySQL command holds two statements, and the count is their combined
                    ' rows. For example, an existing KodeID gives UPDATE 1 plus INSERT 0, which is
                    ' 1, and a new KodeID gives 0 plus 1, which is 1.
                    Result.UpdatedOrInserted += Await .ExecuteNonQueryAsync
                  Next
                End With
              End Using
              Transaction.Commit()
            Catch Ex As Exception
              MessageBox.Show(Ex.Message, Atlas.Functions.Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
              Transaction.Rollback()
              Result = New Atlas.Quartier.Api.PSM.MergeResult
            End Try
          End Using
      End Select
      Return Result
    End Function

    ''' <summary>
    ''' With the error flag set to True, any reference to this property fails to compile.
    ''' </summary>
    <Obsolete("Use MergeCommandSql/MergeCommandMySql instead.", True)>
    Private ReadOnly Property InsertCommand As String
      Get
        With New System.Text.StringBuilder
          With .Append("INSERT INTO tbl_Fristen (")
            .Append("KodeID, Zusatz")
            .Append(") VALUES (")
            .Append("@KodeID, @Zusatz")
            .Append(")")
          End With
          Return .ToString
        End With
      End Get
    End Property

    Private ReadOnly Property MergeCommandSql As String
      Get
        With New System.Text.StringBuilder
          ' A row whose KodeID matches gets its Zusatz replaced, and otherwise a new row is
          ' inserted. The single-row source is built from the two parameters.
          With .Append("MERGE INTO tbl_Fristen AS target")
            .Append(" USING (SELECT ")
            .Append("@KodeID AS KodeID, @Zusatz AS Zusatz")
            .Append(") AS source")
            .Append(" ON target.KodeID=source.KodeID")
            .Append(" WHEN MATCHED THEN ")
            .Append("UPDATE SET ")
            .Append("target.Zusatz=source.Zusatz")
            .Append(" WHEN NOT MATCHED THEN ")
            .Append("INSERT (")
            .Append("KodeID" & SqlSeparatorBreak & "Zusatz")
            .Append(") VALUES (")
            .Append("source.KodeID" & SqlSeparatorBreak & "source.Zusatz")
            .Append(");")
          End With
          Return .ToString
        End With
      End Get
    End Property

    Private ReadOnly Property MergeCommandMySql As String
      Get
        With New System.Text.StringBuilder
            ' Both statements share the same parameters. The NOT EXISTS guard inserts only when
            ' the UPDATE found no row with that KodeID, so an item never adds a second row for an
            ' existing KodeID.
            .Append("UPDATE tbl_Fristen SET Zusatz=@Zusatz WHERE KodeID=@KodeID;")
            .Append("INSERT INTO tbl_Fristen (KodeID, Zusatz) SELECT @KodeID, @Zusatz FROM DUAL")
            .Append(" WHERE NOT EXISTS (SELECT 1 FROM tbl_Fristen WHERE KodeID=@KodeID);")
          Return .ToString
        End With
      End Get
    End Property

#End Region

  End Class

End Namespace
