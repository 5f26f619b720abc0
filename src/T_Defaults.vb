' Holds process-wide shared lists and built-in default connection and mail settings. SharedLists
' keeps two shared lists that are never Nothing when read, and Fill reloads the Mittel list from a
' given connection. Defaults hands out new settings objects on each access, so callers can adjust
' them independently.
Imports Atlas.Mailer

Public Structure SharedLists

	Private Shared Property FieldLstMittel As New List(Of Atlas.Quartier.Mittel)
	''' <summary>
	''' Setting Nothing is allowed; the next read replaces it with an empty list, so callers can
	''' always enumerate the result.
	''' </summary>
	Public Shared Property LstMittel As List(Of Atlas.Quartier.Mittel)
		Get
			If FieldLstMittel Is Nothing Then FieldLstMittel = New List(Of Atlas.Quartier.Mittel)
			Return FieldLstMittel
		End Get
		Set(value As List(Of Atlas.Quartier.Mittel))
			FieldLstMittel = value
		End Set
	End Property

	Private Shared Property FieldLstBehandlungslisten As New List(Of WinSCP.RemoteFileInfo)
	Public Shared Property LstBehandlungslisten As List(Of WinSCP.RemoteFileInfo)
		Get
			If FieldLstBehandlungslisten Is Nothing Then FieldLstBehandlungslisten = New List(Of WinSCP.RemoteFileInfo)
			Return FieldLstBehandlungslisten
		End Get
		Set(value As List(Of WinSCP.RemoteFileInfo))
			FieldLstBehandlungslisten = value
		End Set
	End Property

	Public Shared Sub Fill(Connection As SettingsClientItem)
		' Clear followed by AddRange keeps the same list instance, so code that holds a reference
		' to LstMittel sees the reloaded contents.
		With LstMittel
			.Clear()
			.AddRange(New MittelCollection(Connection, True))
		End With
	End Sub

End Structure

Public Structure Defaults

	Public Shared ReadOnly Property SettingsClient As SettingsClientItem
		Get
			' Targets a local SQL Server on its standard port 1433 and an SFTP file server on port
			' 22; the FTP mode and FTPS settings only take effect if a protocol is changed to FTP.
			' The website file server has no host or credentials by default.
			Return New SettingsClientItem( _
				Atlas.DatabaseType.SQLServer, _
				New DbConnection.LocalDb.Table() _
			) With { _
				.HostName = "127.0.0.1", _
				.PortNumber = 1433, _
				.InitialDatabase = "quartier_global", _
				.UserName = "sa", _
				.Password = "<DATABASE_PASSWORD>", _
				.FileServerHostName = "files.example", _
				.FileServerPortNumber = 22, _
				.FileServerUserName = "<FILESERVER_USER>", _
				.FileServerPassword = "<FILESERVER_PASSWORD>", _
				.FileServerProtocol = WinSCP.Protocol.Sftp, _
				.FileServerFtpMode = WinSCP.FtpMode.Passive, _
				.FileServerFtpSecure = WinSCP.FtpSecure.Explicit, _
				.FileServerOverwriteMode = WinSCP.OverwriteMode.Overwrite, _
				.FileServerHostName_Website = "", _
				.FileServerPortNumber_Website = 22, _
				.FileServerUserName_Website = "", _
				.FileServerPassword_Website = "", _
				.FileServerProtocol_Website = WinSCP.Protocol.Sftp, _
				.FileServerFtpMode_Website = WinSCP.FtpMode.Passive, _
				.FileServerFtpSecure_Website = WinSCP.FtpSecure.Explicit, _
				.FileServerOverwriteMode_Website = WinSCP.OverwriteMode.Overwrite _
			}
		End Get
	End Property

	Public Shared ReadOnly Property EMail As EMailAccount
		Get
			' Sender address and login are empty, so the account needs filling before it can send;
			' the SMTP and POP3 servers come from the MailServers presets.
			Return New EMailAccount() With {
				.SenderAddress = "",
				.SenderName = "Hans Muster",
				.UserName = "",
				.Password = "",
				.Smtp = MailServers.Ionos.Smtp,
				.Pop3 = MailServers.Ionos.Pop3
			}
		End Get
	End Property

End Structure
