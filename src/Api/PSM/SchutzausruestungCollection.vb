' Writes protective-equipment rows (KodeID and ZusatzText) from a list into tbl_Schutzausruestung
' on SQL Server or MySQL, using the connection and loaded items of the inherited collection.
' MergeAsync opens the connection if needed and runs one upsert command per item inside a single
' transaction. It sums the affected-row counts into a MergeResult. UpdateViaApiPsmAsync does the
' same with a plain UPDATE, but only for items whose KodeID is already loaded. On any exception
' both methods show the message, roll back and report zero.
#Region "Imports"

Imports Atlas.Common
Imports Atlas.Connector
Imports Atlas.Quartier
Imports Microsoft.Data.SqlClient
Imports MySqlConnector
Imports System.Text

#End Region ' Imports

Namespace Api.PSM

	''' <summary>
	''' Both constructors only pass their arguments to the base collection.
	''' </summary>
	Public Class SchutzausruestungCollection
		Inherits Thebe.SchutzausruestungCollection

#Region "Constructors"

		Public Sub New(ByVal Connection As Connection)
			MyBase.New(Connection)
		End Sub

		Public Sub New(ByVal Connection As Connection, ByVal ID As Integer)
			MyBase.New(Connection, ID)
		End Sub

#End Region ' Constructors

#Region "IO"

		''' <summary>
		''' Returns 0 for a null or empty list, -1 for a database type other than SQL Server or
		''' MySQL, 0 after a rollback, and otherwise the summed affected-row count.
		''' </summary>
		<DebuggerStepThrough>
		<Obsolete("Verwendung prüfen, nicht löschen.", True)>
		Public Async Function UpdateViaApiPsmAsync(ByVal ItemList As IEnumerable(Of SchutzausruestungItem)) As Task(Of Integer)

			If ItemList Is Nothing OrElse Not ItemList.Any() Then
				Return 0
			End If

			Dim UpdatedOrInserted As Integer = 0

			' This query is deferred and runs only when the loop enumerates it. It keeps incoming
			' items whose KodeID matches a loaded item ignoring case, so "ab1" matches "AB1". An
			' incoming item is yielded once per matching loaded item.
			Dim itemsToLink =
				From q In ItemList
				Join i In Me.Items On q.KodeID.ToUpper() Equals i.KodeID.ToUpper()
				Select q

			Select Case Me.Connection.DatabaseType

				Case Atlas.DatabaseType.SQLServer
					With Me.Connection.SqlConnection
						' The transaction needs an open connection, and an already open one is
						' reused.
						If .State <> ConnectionState.Open Then .Open()
					End With
					Using Transaction = Me.Connection.SqlConnection.BeginTransaction()
						Try
							' One command serves every item, and clearing the parameters on each
							' pass keeps values from the previous item out.
							Using Command As New SqlCommand(Me.UpdateCommandViaKodeID, Me.Connection.SqlConnection, Transaction)
								With Command
									For Each Item As Thebe.SchutzausruestungItem In itemsToLink
										With .Parameters
											.Clear()
											.AddWithValue("@ZusatzText", Item.ZusatzText)
											.AddWithValue("@KodeID", Item.KodeID)
										End With
										UpdatedOrInserted += Await .ExecuteNonQueryAsync()
									Next
								End With
							End Using
							Transaction.Commit()
						Catch ex As Exception
							' A failure on any item discards the whole call's work, and the reset
							' count makes the caller see 0.
							MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
							Transaction.Rollback()
							UpdatedOrInserted = 0
						End Try
					End Using

				Case Atlas.DatabaseType.MySQL
					With Me.Connection.MySqlConnection
						If .State <> ConnectionState.Open Then .Open()
					End With
					Using Transaction = Me.Connection.MySqlConnection.BeginTransaction()
						Try
							Using Command As New MySqlCommand(Me.UpdateCommandViaKodeID, Me.Connection.MySqlConnection, Transaction)
								With Command
									For Each Item As Thebe.SchutzausruestungItem In itemsToLink
										With .Parameters
											.Clear()
											.AddWithValue("@ZusatzText", Item.ZusatzText)
											.AddWithValue("@KodeID", Item.KodeID)
										End With
										UpdatedOrInserted += Await .ExecuteNonQueryAsync()
									Next
								End With
							End Using
							Transaction.Commit()
						Catch ex As Exception
							MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
							Transaction.Rollback()
							UpdatedOrInserted = 0
						End Try
					End Using

				Case Else
					Return -1

			End Select

			Return UpdatedOrInserted

		End Function

		''' <summary>
		''' Upserts every item in the list with no filter against the loaded items. Returns an empty
		''' MergeResult for a null or empty list, a missing or uninitialized connection, an
		''' unsupported database type, or after a rollback.
		''' </summary>
		<DebuggerStepThrough>
		Public Async Function MergeAsync(ByVal ItemList As IEnumerable(Of SchutzausruestungItem)) As Task(Of Atlas.Quartier.Api.PSM.MergeResult)

			Dim Result As New Atlas.Quartier.Api.PSM.MergeResult

			If ItemList Is Nothing OrElse Not ItemList.Any() OrElse Me.Connection Is Nothing OrElse Not Me.Connection.ConnectionInitialized Then
				Return Result
			End If

			Select Case Me.Connection.DatabaseType

				Case Atlas.DatabaseType.SQLServer
					With Me.Connection.SqlConnection
						If .State <> ConnectionState.Open Then .Open()
					End With
					Using Transaction = Me.Connection.SqlConnection.BeginTransaction()
						Try
							Using Command As New SqlCommand(Me.MergeCommandSql, Me.Connection.SqlConnection, Transaction)
								With Command
									For Each Item As Thebe.SchutzausruestungItem In ItemList
										With .Parameters
											.Clear()
											.AddWithValue("@KodeID", Item.KodeID)
											.AddWithValue("@ZusatzText", Item.ZusatzText)
										End With
										Result.UpdatedOrInserted += Await .ExecuteNonQueryAsync()
									Next
								End With
							End Using
							Transaction.Commit()
						Catch ex As Exception
							MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
							Transaction.Rollback()
							' The fresh MergeResult drops the partial sum, so counts from
							' rolled-back items are not reported.
							Result = New Atlas.Quartier.Api.PSM.MergeResult
						End Try
					End Using

				Case Atlas.DatabaseType.MySQL
					With Me.Connection.MySqlConnection
						If .State <> ConnectionState.Open Then .Open()
					End With
					Using Transaction = Me.Connection.MySqlConnection.BeginTransaction()
						Try
							Using Command As New MySqlCommand(Me.MergeCommandMySql, Me.Connection.MySqlConnection, Transaction)
								With Command
									For Each Item As Thebe.SchutzausruestungItem In ItemList
										With .Parameters
											.Clear()
											.AddWithValue("@KodeID", Item.KodeID)
											.AddWithValue("@ZusatzText", Item.ZusatzText)
										End With
										' For MySQL the count comes from the two-statement batch
										' of MergeCommandMySql rather than a single statement.
										Result.UpdatedOrInserted += Await .ExecuteNonQueryAsync()
									Next
								End With
							End Using
							Transaction.Commit()
						Catch ex As Exception
							MessageBox.Show(ex.Message, Atlas.Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
							Transaction.Rollback()
							Result = New Atlas.Quartier.Api.PSM.MergeResult
						End Try
					End Using

				Case Else
					Return Result

			End Select

			Return Result

		End Function

#End Region ' IO

#Region "Privates"

		''' <summary>
		''' Plain UPDATE keyed by KodeID that never inserts, so an unknown key changes nothing and
		''' adds 0.
		''' </summary>
		<Obsolete("Verwendung prüfen, nicht löschen.", True)>
		Private ReadOnly Property UpdateCommandViaKodeID As String
			Get
				Dim SB As New StringBuilder()
				With SB
					.Append("UPDATE tbl_Schutzausruestung SET ")
					.Append("ZusatzText=@ZusatzText")
					.Append(" WHERE KodeID=@KodeID")
				End With
				Return SB.ToString
			End Get
		End Property

		<Obsolete("Use MergeCommandSql/MergeCommandMySql instead.", True)>
		Private ReadOnly Property InsertCommand As String
			Get
				Dim SB As New StringBuilder()
				With SB
					.Append("INSERT INTO tbl_Schutzausruestung (")
					.Append("KodeID, ZusatzText")
					.Append(") VALUES (")
					.Append("@KodeID, @ZusatzText")
					.Append(")")
				End With
				Return SB.ToString()
			End Get
		End Property

		''' <summary>
		''' The parameters form a one-row source matched on KodeID. ZusatzText is updated when the
		''' key exists, and both columns are inserted when it does not. The trailing semicolon ends
		''' the MERGE statement.
		''' </summary>
		Private ReadOnly Property MergeCommandSql As String
			Get
				Dim SB As New StringBuilder()
				With SB
					.Append("MERGE INTO tbl_Schutzausruestung AS target")
					.Append(" USING (SELECT ")
					.Append("@KodeID AS KodeID, @ZusatzText AS ZusatzText")
					.Append(") AS source")
					.Append(" ON target.KodeID=source.KodeID")
					.Append(" WHEN MATCHED THEN ")
					.Append("UPDATE SET ")
					.Append("target.ZusatzText=source.ZusatzText")
					.Append(" WHEN NOT MATCHED THEN ")
					.Append("INSERT (")
					.Append("KodeID" & Cnst.SqlSeparatorBreak & "ZusatzText")
					.Append(") VALUES (")
					.Append("source.KodeID" & Cnst.SqlSeparatorBreak & "source.ZusatzText")
					.Append(");")
				End With
				Return SB.ToString()
			End Get
		End Property

		''' <summary>
		''' Emulates the upsert with two statements in one command text that share the same
		''' parameters. The UPDATE changes an existing row first. Then the INSERT from DUAL adds a
		''' row only while no row with that KodeID exists.
		''' </summary>
		Private ReadOnly Property MergeCommandMySql As String
			Get
				Dim SB As New StringBuilder()
				With SB
					.Append("UPDATE tbl_Schutzausruestung SET ZusatzText=@ZusatzText WHERE KodeID=@KodeID;")
					.Append("INSERT INTO tbl_Schutzausruestung (KodeID, ZusatzText) SELECT @KodeID, @ZusatzText FROM DUAL")
					.Append(" WHERE NOT EXISTS (SELECT 1 FROM tbl_Schutzausruestung WHERE KodeID=@KodeID);")
				End With
				Return SB.ToString()
			End Get
		End Property

#End Region

	End Class

End Namespace
