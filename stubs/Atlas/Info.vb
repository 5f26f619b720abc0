' Stand-in for the maker's framework "Atlas": Atlas.Info (program, support and system
' information, the update client) and Atlas.Mailer (mail accounts and servers). The update
' client reaches no server; mail goes out through System.Net.Mail.

Namespace Atlas.Info

    Public Class GlobOptions
        Public Property IncludeSystemInfo As Boolean = False
        Public Property Debug As Boolean = False
    End Class

    ''' <summary>Everything a program tells about itself and its maker.</summary>
    Public Class Glob
        ''' <summary>The program's information, set when it is built.</summary>
        Public Shared Property Current As Glob

        Public Sub New()
            Current = Me
        End Sub

        Protected Property SInitialize As Stopwatch = New Stopwatch
        Public ReadOnly Property TotalRuntime As Stopwatch = Stopwatch.StartNew
        Public Property Options As GlobOptions = New GlobOptions

        Public Property SenderName As String = String.Empty
        Public Property SenderAddress As String = String.Empty
        Public Property UserName As String = String.Empty
        Public Property Password As String = String.Empty
        Public Property ReplyTo As String = String.Empty
        Public Property Smtp As Mailer.MailServer
        Public Property Pop3 As Mailer.MailServer
        Public Property Imap As Mailer.MailServer

        Protected FieldProgramIcon As Icon
        Protected FieldShowEula As Boolean
        Protected FieldShowErrors As Boolean
        Protected FieldUpdateServer As String = String.Empty
        Protected FieldProgramInfo As ProgramInfo
        Protected FieldSupportInfo As SupportInfo
        Protected FieldSystemInfo As SystemInfo.Data
        Protected FieldUpdater As XUpdater

        Public ReadOnly Property UpdateServer As String
            Get
                Return FieldUpdateServer
            End Get
        End Property

        Public ReadOnly Property SupportInfo As SupportInfo
            Get
                Return FieldSupportInfo
            End Get
        End Property

        ''' <summary>The account that problem reports are sent with.</summary>
        Public ReadOnly Property MailAccount As Mailer.EMailAccount
            Get
                Return New Mailer.EMailAccount(SenderName, SenderAddress, UserName, Password, ReplyTo, Smtp.HostName, Smtp.PortNumber, Smtp.Auth)
            End Get
        End Property
    End Class

    Public NotInheritable Class ProgramInfo
        Public ReadOnly Property Name As String = Application.ProductName
        Public ReadOnly Property Version As String = Application.ProductVersion
    End Class

    ''' <summary>Who supports the program and how to reach them.</summary>
    Public NotInheritable Class SupportInfo
        Public ReadOnly Property Title As String
        Public ReadOnly Property Company As String
        Public ReadOnly Property Address As String
        Public ReadOnly Property MapUrl As String
        Public ReadOnly Property Phone As String
        Public ReadOnly Property EMail As String
        Public ReadOnly Property Web As String
        Public ReadOnly Property Image As Image
        Public ReadOnly Property Program As New ProgramInfo

        Public Sub New(Title As String, Company As String, Address As String, MapUrl As String, Phone As String, EMail As String, Web As String, Image As Image)
            Me.Title = Title : Me.Company = Company : Me.Address = Address : Me.MapUrl = MapUrl
            Me.Phone = Phone : Me.EMail = EMail : Me.Web = Web : Me.Image = Image
        End Sub
    End Class

    Public NotInheritable Class SystemInfo
        Public NotInheritable Class Data
            Public ReadOnly Property Lines As New List(Of String)

            Public Sub New()
            End Sub

            Public Sub New(IncludeEnvironment As Boolean, IncludeDrives As Boolean)
                Lines.Add($"Rechner: {Environment.MachineName}")
                Lines.Add($"Benutzer: {Environment.UserName}")
                Lines.Add($"System: {Environment.OSVersion}")
                Lines.Add($"Laufzeit: {Environment.Version}")
                If IncludeEnvironment Then Lines.AddRange(Environment.GetEnvironmentVariables().Keys.Cast(Of String).Select(Function(k) $"{k}={Environment.GetEnvironmentVariable(k)}"))
                If IncludeDrives Then Lines.AddRange(IO.DriveInfo.GetDrives().Select(Function(d) d.Name))
            End Sub
        End Class
    End Class

    Public NotInheritable Class XUpdateExtensionInfo
    End Class

    ''' <summary>Update client: holds its settings and contacts no update server.</summary>
    Public NotInheritable Class XUpdater
        Public ReadOnly Property Account As Mailer.EMailAccount
        Public ReadOnly Property UpdateServer As String

        Public Sub New(Account As Mailer.EMailAccount, ReplyTo As String, Silent As Boolean, CheckOnStart As Boolean, Extensions As XUpdateExtensionInfo, UpdateServer As String, SenderName As String)
            Me.Account = Account
            Me.UpdateServer = UpdateServer
        End Sub
    End Class

End Namespace

Namespace Atlas.Mailer

    Public NotInheritable Class MailServer
        Public ReadOnly Property HostName As String
        Public ReadOnly Property PortNumber As Integer
        Public ReadOnly Property Auth As Boolean
        Public Sub New(HostName As String, PortNumber As Integer, Auth As Boolean)
            Me.HostName = HostName : Me.PortNumber = PortNumber : Me.Auth = Auth
        End Sub
    End Class

    Public NotInheritable Class MailServers
        Public NotInheritable Class Ionos
            Public Shared ReadOnly Property Smtp As New MailServer("smtp.ionos.de", 587, True)
            Public Shared ReadOnly Property Pop3 As New MailServer("pop.ionos.de", 995, True)
            Public Shared ReadOnly Property Imap As New MailServer("imap.ionos.de", 993, True)
        End Class
    End Class

    Public Class EMailAccount
        Public Property SenderName As String = String.Empty
        Public Property SenderAddress As String = String.Empty
        Public Property UserName As String = String.Empty
        Public Property Password As String = String.Empty
        Public Property ReplyTo As String = String.Empty
        Public Property Smtp As MailServer
        Public Property Pop3 As MailServer

        Public Sub New()
        End Sub

        Public Sub New(SenderName As String, SenderAddress As String, UserName As String, Password As String, ReplyTo As String, SmtpHost As String, SmtpPort As Integer, SmtpAuth As Boolean)
            Me.SenderName = SenderName : Me.SenderAddress = SenderAddress : Me.UserName = UserName
            Me.Password = Password : Me.ReplyTo = ReplyTo
            Smtp = New MailServer(SmtpHost, SmtpPort, SmtpAuth)
        End Sub
    End Class

End Namespace
