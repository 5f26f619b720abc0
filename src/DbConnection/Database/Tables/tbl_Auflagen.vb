Namespace DbConnection.Database.Tables

	''' <summary>
	''' The private constructor prevents instances, so only the shared members are used.
	''' </summary>
	Public NotInheritable Class tbl_Auflagen
		''' <summary>
		''' Name der Tabelle.
		''' </summary>
		Public Const TableName As String = "tbl_Auflagen"

		''' <summary>
		''' Shortcut, der vor die Columns kommt.
		''' </summary>
		Private Const TableShortcut As String = "ALG_"

		Private Sub New()
		End Sub

		''' <summary>
		''' Name aller Spalten der Tabelle.
		''' </summary>
		Public NotInheritable Class Columns

			''' <summary>
			''' ID der Auflage
			''' </summary>
			Public Const PrimaryKey As String = "AuflageID"

			Public Const Auflage As String = "Auflage"

			Public Const Bemerkung As String = "Bemerkung"

		End Class

		''' <summary>
		''' Name aller Indizies der Tabelle.
		''' </summary>
		Public NotInheritable Class Indizies

		End Class

		''' <summary>
		''' Name aller Fremdschlüssel der Tabelle.
		''' </summary>
		Public NotInheritable Class ForeignKeys


		End Class

		''' <summary>
		''' Name aller einzigartigen Spalten der Tabelle.
		''' </summary>
		Public NotInheritable Class Uniques


		End Class

		''' <summary>
		''' Name aller temporären Spalten der Tabelle.
		''' </summary>
		Public NotInheritable Class Tmp

		End Class

#Region "Create"

		''' <summary>
		''' Erstellt die Tabelle.
		''' </summary>
		''' <param name="Connection">Connection, mit der die Verbindung zur Datenbank hergestellt wird.</param>
		Public Shared Function Create(ByVal Connection As Microsoft.Data.SqlClient.SqlConnection) As Boolean
			' A missing connection is reported the same way as other failures: message box and
			' False.
			If Connection Is Nothing Then
				MessageBox.Show("Connection wurde nicht initialisiert.", TableName, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Return False
			End If

			Dim Item As New WirkstoffItem
			Dim mSchema As New Atlas.Connector.Schema.Sql(Connection)


			Dim mCommand As New Text.StringBuilder

			With mCommand

				.Append("CREATE TABLE " & TableName & " (")
				.Append(Columns.PrimaryKey & " " & Atlas.Extensions.GetAutoIncrementString(Connection) & ", ")
				' Both text columns hold at most 255 characters.
				.Append(Columns.Auflage & " " & Atlas.Connector.SqlDbTypeCollection.GetByValue(SqlDbType.VarChar).SqlValue & "(255), ")
				.Append(Columns.Bemerkung & " " & Atlas.Connector.SqlDbTypeCollection.GetByValue(SqlDbType.VarChar).SqlValue & "(255)")

				' Primary Key
				.Append(", PRIMARY KEY CLUSTERED (" & Columns.PrimaryKey & " ASC)WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) ON [PRIMARY]")

			End With

			' Any failure while opening, checking or creating is shown to the user and reported as
			' False. No exception reaches the caller.
			Try

				Using mSqlCommand As New Microsoft.Data.SqlClient.SqlCommand(mCommand.ToString, Connection)
					With mSqlCommand
						' Only opens a closed connection. Disposing the command at the end does
						' not close it, so the connection stays open for the caller.
						If .Connection.State <> ConnectionState.Open Then .Connection.Open()

						' The table is created only when it is missing. An existing table is left
						' unchanged, even if its columns differ, and the call still returns True.
						If mSchema.TableExists(TableName) = False Then
							' Tabelle erstellen
							.ExecuteNonQuery()
							'...sql = neu laden
							mSchema.Reload()

						End If

						For Each mCol In Item.GetColumns

						Next

					End With
				End Using
				Return True

			Catch ex As Exception
				MessageBox.Show(ex.Message, TableName, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Return False
			End Try


		End Function

		''' <summary>
		''' Erstellt die Tabelle.
		''' </summary>
		''' <param name="Connection">Connection, mit der die Verbindung zur Datenbank hergestellt wird.</param>
		Public Shared Function Create(ByVal Connection As MySqlConnector.MySqlConnection) As Boolean
			If Connection Is Nothing Then
				MessageBox.Show("Connection wurde nicht initialisiert.", TableName, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Return False
			End If

			Dim Item As New WirkstoffItem
			Dim mSchema As New Atlas.Connector.Schema.MySql(Connection)

			Dim mCommand As New Text.StringBuilder

			With mCommand

				.Append("CREATE TABLE " & TableName & " (")
				.Append(Columns.PrimaryKey & " " & Atlas.Extensions.GetAutoIncrementString(Connection) & ", ")
				.Append(Columns.Auflage & " " & Atlas.Connector.MySqlDbTypeCollection.GetByValue(MySqlConnector.MySqlDbType.VarChar).SqlValue & "(255), ")
				.Append(Columns.Bemerkung & " " & Atlas.Connector.MySqlDbTypeCollection.GetByValue(MySqlConnector.MySqlDbType.VarChar).SqlValue & "(255)")

				' Primary Key
				.Append(", PRIMARY KEY (" & Columns.PrimaryKey & "), UNIQUE KEY (" & Columns.PrimaryKey & ")")

				' InnoDB with AUTO_INCREMENT=1, so the first generated AuflageID is 1.
				.Append(") ENGINE=InnoDB AUTO_INCREMENT=1 DEFAULT CHARSET=utf8")

			End With

			Try

				Using mMySqlCommand As New MySqlConnector.MySqlCommand(mCommand.ToString, Connection)
					With mMySqlCommand
						If .Connection.State <> ConnectionState.Open Then .Connection.Open()

						' The MySQL schema object is rebuilt after creation, not reloaded, so
						' later lookups through it include the new table.
						If mSchema.TableExists(TableName) = False Then
							' Tabelle erstellen
							.ExecuteNonQuery()
							'...sql = neu laden
							mSchema = New Atlas.Connector.Schema.MySql(.Connection)

						End If

						For Each mCol In Item.GetColumns

						Next
					End With
				End Using
				Return True

			Catch ex As Exception
				MessageBox.Show(ex.Message, TableName, MessageBoxButtons.OK, MessageBoxIcon.Error)
				Return False
			End Try


		End Function

#End Region

	End Class


End Namespace
