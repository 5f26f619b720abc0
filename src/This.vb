Imports Atlas
Imports Atlas.Extensions
Imports Atlas.Info

Friend Class This

#Region "Info"

    ''' <summary>
    ''' Remains Nothing until code assigns an Info instance, so reads before that get Nothing.
    ''' </summary>
    Public Shared Property I As Info = Nothing

    Public NotInheritable Class Info
        Inherits Atlas.Info.Glob

        Public ReadOnly Property Version As Version
            Get
                Try
                    ' Reading the deployment version throws when the program is not
                    ' network-deployed, and the catch then reports version 0.0.0.0.
                    Return My.Application.Deployment.CurrentVersion
                Catch ex As Exception
                    Return New Version(0, 0, 0, 0)
                End Try
            End Get
        End Property

        Public Sub New()
            Initialize()
        End Sub

        Public Sub New(ByVal Options As Atlas.Info.GlobOptions)
            ' Options must be set before Initialize, which reads IncludeSystemInfo and Debug from
            ' it.
            MyBase.Options = Options
            Initialize()
        End Sub

        Private Sub Initialize()
            ' Times the whole initialisation, and the timing is shown only when Options.Debug is
            ' True.
            SInitialize = Stopwatch.StartNew
            SenderName = Application.ProductName
            SenderAddress = "report@vendor.example"
            UserName = "report@vendor.example"
            Password = "<PASSWORD>"
            ReplyTo = "report@vendor.example"
            Smtp = Mailer.MailServers.Ionos.Smtp
            Pop3 = Mailer.MailServers.Ionos.Pop3
            Imap = Mailer.MailServers.Ionos.Imap
            FieldProgramIcon = My.Resources.Leave_ICO8
            FieldShowEula = False
            FieldShowErrors = False
            FieldUpdateServer = "apps.vendor.example"
            FieldProgramInfo = New Atlas.Info.ProgramInfo
            FieldSupportInfo = New Atlas.Info.SupportInfo("Programmierung", $"{My.Application.Info.Copyright} | {My.Application.Info.Trademark}", "Musterstraße 1 - 12345 Musterstadt",
                                                          "https://www.google.de/maps/place/", "01234/567890", "support@vendor.example", "www.vendor.example", My.Resources.Location_32_PNG)
            ' IncludeSystemInfo chooses between the two SystemInfo.Data constructors.
            FieldSystemInfo = If(Options.IncludeSystemInfo, New SystemInfo.Data(False, False), New SystemInfo.Data())

            ' The update account reuses the host, port and authentication of the SMTP server
            ' assigned above.
            Dim UpdateAccount As Mailer.EMailAccount = New Mailer.EMailAccount(SenderName, "report@vendor.example", "report@vendor.example", "<PASSWORD>", "update@vendor.example",
                                                                      Mailer.MailServers.Ionos.Smtp.HostName, Mailer.MailServers.Ionos.Smtp.PortNumber, Mailer.MailServers.Ionos.Smtp.Auth)
            Dim UpdateExt As XUpdateExtensionInfo = New XUpdateExtensionInfo
            ' Built last because it uses UpdateAccount and SenderName, which are set above.
            FieldUpdater = New XUpdater(UpdateAccount, UpdateAccount.ReplyTo, False, True, UpdateExt, UpdateServer, SenderName)
            SInitialize.Stop()

            If Options.Debug = True Then
                SInitialize.Show("Initialize Info")
                TotalRuntime.Show("TotalRuntime")
            End If
        End Sub

    End Class

#End Region

    Public Shared ReadOnly Property R As Registry
        Get
            ' A new Registry is created on every read, so no registry state is kept here between
            ' calls.
            Return New Registry
        End Get
    End Property

    ''' <summary>
    ''' Constants are fixed when the program is built, so changing a switch needs a rebuild.
    ''' </summary>
    Public Structure Functions

        Public Const ExportTo_FTP As Boolean = True
        Public Const ExportTo_EMail As Boolean = True
        Public Const DateiTypenNeu As Boolean = False
        Public Const RemovePDFPathFromPDFLink As Boolean = True

        Public Const PDM As PermitDeleteMode = PermitDeleteMode.CompleteFolder
        Public Const DEXM As DataExportMode = DataExportMode.Xml

        Public Shared ReadOnly Property DefaultFormSize As Size
            Get
                ' Returns a new 1440 by 900 Size on every read.
                Return New Size(1440, 900)
            End Get
        End Property

    End Structure

End Class
