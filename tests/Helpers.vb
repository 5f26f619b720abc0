Imports System.Reflection
Imports MySqlConnector

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Drives the program's windows without a user.</summary>
Friend Module Ui

    ''' <summary>
    ''' Runs Action. Every modal window that opens meanwhile is closed with the next of Answers (OK
    ''' when they run out); the texts of these windows are returned.
    ''' </summary>
    Public Function Run(Action As Action, ParamArray Answers As DialogResult()) As List(Of String)
        Return Run(Action, Nothing, Answers)
    End Function

    ''' <summary>The texts of the windows closed so far by the running Run.</summary>
    Public Property Seen As New List(Of String)

    ''' <summary>As Run; a window that is no message box is handed to Handle, which must close it.</summary>
    Public Function Run(Action As Action, Handle As Action(Of Form), ParamArray Answers As DialogResult()) As List(Of String)
        Dim Texts As New List(Of String)
        Seen = Texts
        Dim Queue As New Queue(Of DialogResult)(Answers)
        Dim Known = Application.OpenForms.Cast(Of Form).ToList
        Using T As New Timer With {.Interval = 50}
            AddHandler T.Tick, Sub()
                                   For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso Not Known.Contains(x)).ToList
                                       Known.Add(f)
                                       Dim Text = TryCast(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)?.GetValue(f), String)
                                       Texts.Add(If(Text, f.Text))
                                       If Text Is Nothing AndAlso Handle IsNot Nothing Then Handle(f) Else f.DialogResult = If(Queue.Count > 0, Queue.Dequeue, DialogResult.OK)
                                   Next
                               End Sub
            T.Start()
            Action()
        End Using
        Return Texts
    End Function

    ''' <summary>Shows the window and lets its Load and Shown handlers run, with the program's synchronisation context.</summary>
    Public Sub Show(f As Form, Optional Owner As Form = Nothing)
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Dim Shown As Boolean
        AddHandler f.Shown, Sub() Shown = True
        f.Show(Owner)
        For i = 1 To 200
            Application.DoEvents()
            If Shown Then Exit For
            Threading.Thread.Sleep(10)
        Next
    End Sub

    ''' <summary>Starts the program as its user would, with Profile the chosen one of a new local profile database.</summary>
    Public Function StartWith(Profile As SettingsClientItem) As frm_Main
        Dim Folder = IO.Path.Combine(IO.Path.GetTempPath, "thebe-" & Guid.NewGuid.ToString("N"))
        Thebe.My.MySettings.Default.Global_DatabaseDirectory = Folder
        IO.Directory.CreateDirectory(Folder)
        Dim Local = New Atlas.Connector.Connection(New Atlas.Connector.ConnectionData(Atlas.DatabaseType.SQLite, IO.Path.Combine(Folder, "Thebe.sqlite")))
        Thebe.My.MySettings.Default.Global_SelectedServer = CInt(New SettingsClientCollection(Local, New Thebe.DbConnection.LocalDb.Table).Add(Profile).SettingsID)
        Dim Main As New frm_Main
        Show(Main)
        Return Main
    End Function

    ''' <summary>Lets the window work (async handlers included) until Done holds; False after 20 s.</summary>
    Public Function WaitFor(Done As Func(Of Boolean)) As Boolean
        For i = 1 To 2000
            Application.DoEvents()
            If Done() Then Return True
            Threading.Thread.Sleep(10)
        Next
        Return False
    End Function

    ''' <summary>Clicks a control through its protected OnClick, as a mouse click would.</summary>
    Public Sub Click(c As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
    End Sub

    ''' <summary>Presses a key in the window, as the keyboard would with KeyPreview.</summary>
    Public Sub Key(f As Form, KeyCode As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {New KeyEventArgs(KeyCode)})
        Application.DoEvents()
    End Sub

End Module

''' <summary>The test database thebe_test on the local MariaDB, built from the program's schema.</summary>
Friend Module Db

    Public Const Host As String = "127.0.0.1"
    Public Const Name As String = "thebe_test"

    Public Function Profile(Optional Password As String = "thebe") As SettingsClientItem
        Return New SettingsClientItem(Atlas.DatabaseType.MySQL, New DbConnection.LocalDb.Table) With {
            .Description = "Test", .HostName = Host, .PortNumber = 3306, .InitialDatabase = Name, .UserName = "thebe", .Password = Password}
    End Function

    ''' <summary>An empty database with the schema.</summary>
    Public Function Reset() As SettingsClientItem
        Using c As New MySqlConnection($"Server={Host};User ID=thebe;Password=thebe")
            c.Open()
            Using cmd As New MySqlCommand($"DROP DATABASE IF EXISTS {Name}; CREATE DATABASE {Name} CHARACTER SET utf8mb4; USE {Name}; " & IO.File.ReadAllText(SchemaFile), c)
                cmd.ExecuteNonQuery()
            End Using
        End Using
        Return Profile()
    End Function

    ''' <summary>A file of the checkout, e.g. ("src", "Schema.MySql.sql").</summary>
    Public Function RepoFile(ParamArray Parts As String()) As String
        Dim Dir = New IO.DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory)
        Do Until IO.Directory.Exists(IO.Path.Combine(Dir.FullName, "src"))
            Dir = Dir.Parent
        Loop
        Return IO.Path.Combine({Dir.FullName}.Concat(Parts).ToArray)
    End Function

    Private ReadOnly Property SchemaFile As String
        Get
            Return RepoFile("src", "Schema.MySql.sql")
        End Get
    End Property

    ''' <summary>An empty database with the products of tests/data/Products.sql.</summary>
    Public Function Seed() As SettingsClientItem
        Reset()
        Exec(IO.File.ReadAllText(RepoFile("tests", "data", "Products.sql")))
        Return Profile()
    End Function

    Public Function Exec(Sql As String) As Object
        Using c As New MySqlConnection($"Server={Host};Database={Name};User ID=thebe;Password=thebe"), cmd As New MySqlCommand(Sql, c)
            c.Open()
            Return cmd.ExecuteScalar()
        End Using
    End Function

End Module
