' Stand-in for the maker's framework "Atlas" (core namespace): database types, the collection
' interface, method names, random keys and common constants. Only what Thebe calls.

Namespace Atlas

    Public Enum DatabaseType
        Unknown = 0
        SQLServer = 1
        MySQL = 2
        OLEDB = 3
        SQLite = 4
        Custom = 5
    End Enum

    Public Enum DatabaseTypeMode
        Undefined = 0
    End Enum

    Public Enum RandomKeyModeValue
        AlphaNumeric = 0
    End Enum

    ''' <summary>A collection that is loaded from a connection and can be cleared and reloaded.</summary>
    Public Interface ICollectionExtension
        Property Connection As Connector.Connection
        Sub Clear()
        Sub Reload()
    End Interface

    Public Module Functions

        ''' <summary>Name of the calling method, used as message box caption.</summary>
        Public Function GetMethodName(<Runtime.CompilerServices.CallerMemberName> Optional Name As String = "") As String
            Return Name
        End Function

        ''' <summary>The query that returns the ID of the row this connection inserted last.</summary>
        Public Function GetIdentityCommand(Connection As Microsoft.Data.SqlClient.SqlConnection) As String
            Return "SELECT @@IDENTITY"
        End Function

        Public Function GetIdentityCommand(Connection As MySqlConnector.MySqlConnection) As String
            Return "SELECT LAST_INSERT_ID()"
        End Function

        Public NotInheritable Class Atlas

            Public Shared Function GetMethodName(<Runtime.CompilerServices.CallerMemberName> Optional Name As String = "") As String
                Return Name
            End Function

            Public Shared Function RandomKey(Length As Integer, Mode As RandomKeyModeValue) As String
                Const Chars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789"
                Dim Bytes(Length - 1) As Byte
                Using Rng = Security.Cryptography.RandomNumberGenerator.Create()
                    Rng.GetBytes(Bytes)
                End Using
                Return New String(Bytes.Select(Function(b) Chars(b Mod Chars.Length)).ToArray)
            End Function

        End Class

    End Module

End Namespace

Namespace Atlas.Common

    Public NotInheritable Class Cnst
        Public Const CrLf As String = vbCrLf
        Public Const SqlSeparatorBreak As String = "," & vbCrLf
    End Class

    Public NotInheritable Class DefaultValues
        Public NotInheritable Class DateTime
            ''' <summary>The "no date" value.</summary>
            Public Shared ReadOnly Sinatra As Date = New Date(1915, 12, 12)
        End Class
    End Class

End Namespace
