Imports Atlas

Namespace DbConnection.LocalDb

	''' <summary>
	''' The table of connection profiles in the local database (SQLite or Access). Its columns carry
	''' the names of the SettingsClientItem properties and of the settings window's fields.
	''' </summary>
	Public NotInheritable Class Table

		Public ReadOnly Property Name As String = "tbl_Settings"

		Public Const PrimaryKey As String = "SettingsID"

		''' <summary>Column name and kind: T text, I number, B yes/no.</summary>
		Public Shared ReadOnly Property Columns As (Name As String, Kind As Char)()
			Get
				Dim Lst As New List(Of (Name As String, Kind As Char)) From {("Description", "T"c), ("DatabaseType", "I"c), ("HostName", "T"c), ("PortNumber", "I"c), ("InitialDatabase", "T"c), ("UserName", "T"c), ("Password", "T"c)}
				For Each Suffix In {"", "_Website"}
					Lst.AddRange({("FileServerHostName" & Suffix, "T"c), ("FileServerPortNumber" & Suffix, "I"c), ("FileServerUserName" & Suffix, "T"c), ("FileServerPassword" & Suffix, "T"c), ("FileServerRootDirectory" & Suffix, "T"c),
								  ("FileServerProtocol" & Suffix, "I"c), ("FileServerFtpMode" & Suffix, "I"c), ("FileServerFtpSecure" & Suffix, "I"c), ("FileServerOverwriteMode" & Suffix, "I"c)})
				Next
				Lst.AddRange({("SortierungMittel", "I"c), ("SortierungDuenger", "I"c), ("EMailSenderName", "T"c), ("EMailAdresse", "T"c), ("EMailReplyTo", "T"c), ("EMailLogin", "T"c),
							  ("EMailPassword", "T"c), ("EMailSmtpServer", "T"c), ("EMailSmtpPort", "I"c), ("EMailSmtpAuth", "B"c)})
				Return Lst.ToArray
			End Get
		End Property

		''' <summary>Creates the table in the local database when it is missing.</summary>
		Public Sub Create(Connection As Connector.Connection)
			Dim Access As Boolean = Connection.DatabaseType = DatabaseType.OLEDB
			Connection.Open()
			If Access Then
				If Connection.OleDbConnection.GetSchema("Tables").Rows.Cast(Of DataRow).Any(Function(r) Name.Equals(r("TABLE_NAME"))) Then Exit Sub
			End If
			Dim Definition = Columns.Select(Function(c) $"{c.Name} " & If(c.Kind = "T"c, If(Access, "TEXT(255)", "TEXT"), If(c.Kind = "I"c, If(Access, "INTEGER", "INT"), If(Access, "YESNO", "BOOLEAN"))))
			Using cmd = Connection.ProviderConnection.CreateCommand()
				cmd.CommandText = $"CREATE TABLE {If(Access, "", "IF NOT EXISTS ")}{Name} ({PrimaryKey} {If(Access, "COUNTER PRIMARY KEY", "INTEGER PRIMARY KEY AUTOINCREMENT")}, {String.Join(", ", Definition)})"
				cmd.ExecuteNonQuery()
			End Using
		End Sub

	End Class

End Namespace
