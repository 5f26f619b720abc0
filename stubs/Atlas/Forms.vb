' Stand-in for the maker's framework "Atlas": its windows (support information, problem report,
' debug list), the grid button column, the mail sender and remote support. Remote support is a
' host program: its stand-in starts nothing and says so.

Imports System.Configuration
Imports System.Net.Mail

Namespace Atlas

    ''' <summary>Shows who supports the program and how to reach them.</summary>
    Public Class frm_Info
        Inherits Form

        Public Sub New(Info As Info.SupportInfo)
            Text = "Info"
            StartPosition = FormStartPosition.CenterParent
            Size = New Size(460, 300)
            KeyPreview = True
            Dim Lines = {Info.Program.Name & " " & Info.Program.Version, Info.Title, Info.Company, Info.Address, "Telefon: " & Info.Phone, "E-Mail: " & Info.EMail, "Web: " & Info.Web}
            Controls.Add(New Label With {.Name = "lbl_Info", .Dock = DockStyle.Fill, .Padding = New Padding(12), .Text = String.Join(vbCrLf, Lines)})
            AddHandler KeyDown, Sub(s, e) If e.KeyCode = Keys.Escape Then Close()
        End Sub
    End Class

    ''' <summary>A problem report: what happened and how to reach the sender, sent by mail.</summary>
    Public Class frm_Problemerfassung
        Inherits Form

        Public ReadOnly tb_Problem As New TextBox With {.Name = "tb_Problem", .Multiline = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Vertical}
        Public ReadOnly tb_Kontakt As New TextBox With {.Name = "tb_Kontakt", .Dock = DockStyle.Top}
        Public WithEvents btn_Senden As New Button With {.Name = "btn_Senden", .Text = "Senden", .Dock = DockStyle.Bottom, .Height = 32}
        Private ReadOnly Info As Info.SupportInfo

        Public Sub New(Info As Info.SupportInfo)
            Me.Info = Info
            Text = "Problem melden"
            StartPosition = FormStartPosition.CenterParent
            Size = New Size(560, 420)
            KeyPreview = True
            Controls.Add(tb_Problem)
            Controls.Add(New Label With {.Text = "Was ist passiert?", .Dock = DockStyle.Top, .Height = 20})
            Controls.Add(tb_Kontakt)
            Controls.Add(New Label With {.Text = "Kontakt (Name, Telefon oder E-Mail):", .Dock = DockStyle.Top, .Height = 20})
            Controls.Add(btn_Senden)
            AddHandler KeyDown, Sub(s, e) If e.KeyCode = Keys.Escape Then Close()
        End Sub

        Private Sub btn_Senden_Click(sender As Object, e As EventArgs) Handles btn_Senden.Click
            Try
                Mailer.Sender.Send(Info.EMail, $"Problemmeldung {Info.Program.Name} {Info.Program.Version}", $"Kontakt: {tb_Kontakt.Text}{vbCrLf}{vbCrLf}{tb_Problem.Text}")
                DialogResult = DialogResult.OK
                Close()
            Catch ex As Exception
                MessageBox.Show(ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
    End Class

    ''' <summary>A plain grid of the list it is given.</summary>
    Public Class frm_ListDebug
        Inherits Form

        Public ReadOnly dgv_Data As New DataGridView With {.Name = "dgv_Data", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}

        Public Sub New(Data As IEnumerable, Title As String, [ReadOnly] As Boolean, AutoSizeColumns As Boolean)
            Text = Title
            Size = New Size(1000, 600)
            dgv_Data.ReadOnly = [ReadOnly]
            If AutoSizeColumns Then dgv_Data.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            dgv_Data.DataSource = Data.Cast(Of Object).ToList
            Controls.Add(dgv_Data)
        End Sub
    End Class

    ''' <summary>A button column for a grid, built from name, header and button text.</summary>
    Public Class ExtendedDataGridViewButtonColumn
        Public ReadOnly Property Column As DataGridViewButtonColumn

        Public Sub New(Name As String, HeaderText As String, ButtonText As String, UseButtonText As Boolean, Width As Integer, Visible As Boolean)
            Column = New DataGridViewButtonColumn With {.Name = Name, .HeaderText = HeaderText, .Text = ButtonText, .UseColumnTextForButtonValue = UseButtonText, .Visible = Visible}
            If Width > 0 Then Column.Width = Width
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return Column.Name
            End Get
        End Property

        Public Property Frozen As Boolean
            Get
                Return Column.Frozen
            End Get
            Set(value As Boolean)
                Column.Frozen = value
            End Set
        End Property

        Public Property DisplayIndex As Integer
            Get
                Return Column.DisplayIndex
            End Get
            Set(value As Integer)
                Column.DisplayIndex = value
            End Set
        End Property
    End Class


End Namespace

Namespace Atlas.Mailer

    ''' <summary>
    ''' Sends mail. With the setting "Atlas.MailPickupDirectory" (appSettings) the mail is written as
    ''' a file into that folder instead of going to a mail server.
    ''' </summary>
    Public Module Sender
        Public Sub Send([To] As String, Subject As String, Body As String)
            Dim Account = Global.Atlas.Info.Glob.Current.MailAccount
            Using Message As New MailMessage(Account.SenderAddress, [To], Subject, Body), Client As New SmtpClient
                Dim Pickup = ConfigurationManager.AppSettings("Atlas.MailPickupDirectory")
                If String.IsNullOrEmpty(Pickup) Then
                    Client.Host = Account.Smtp.HostName
                    Client.Port = Account.Smtp.PortNumber
                    Client.EnableSsl = True
                    Client.Credentials = New Net.NetworkCredential(Account.UserName, Account.Password)
                Else
                    Pickup = IO.Path.GetFullPath(Pickup)
                    IO.Directory.CreateDirectory(Pickup)
                    Client.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory
                    Client.PickupDirectoryLocation = Pickup
                End If
                Client.Send(Message)
            End Using
        End Sub
    End Module

End Namespace

Namespace Atlas.Install.Software

    ''' <summary>Remote support is a host program that is not part of this build: nothing is started.</summary>
    Public NotInheritable Class RustDesk
        Public Shared Function RunDirect(Arguments As String) As Boolean
            MessageBox.Show("Die Fernwartung ist auf diesem System nicht installiert.", "Fernwartung", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End Function
    End Class

End Namespace
