Imports Microsoft.Win32

''' <summary>
''' Values the program keeps between runs in the user's registry hive (HKCU\Software\Thebe).
''' </summary>
Public NotInheritable Class Registry

    Private Const KeyName As String = "Software\Thebe"

    Public Property LastLocalBackupDirectory As IO.DirectoryInfo
        Get
            ' CreateSubKey opens the key and creates it if missing, so the getter also works on
            ' the first run.
            Using Key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(KeyName)
                Dim Value = TryCast(Key.GetValue(NameOf(LastLocalBackupDirectory)), String)
                ' A missing or empty value gives Nothing.
                Return If(String.IsNullOrEmpty(Value), Nothing, New IO.DirectoryInfo(Value))
            End Using
        End Get
        Set(value As IO.DirectoryInfo)
            Using Key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(KeyName)
                ' Nothing is stored as an empty string, which the getter reads back as Nothing.
                Key.SetValue(NameOf(LastLocalBackupDirectory), If(value Is Nothing, String.Empty, value.FullName))
            End Using
        End Set
    End Property

End Class
