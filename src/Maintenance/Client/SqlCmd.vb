' Read-only holder that pairs an SQL command text with one parameter name and its value, all set
' once through the constructor.
Namespace Maintenance.Client
Friend NotInheritable Class SqlCmd

    Public ReadOnly Property Command As String = String.Empty
    Public ReadOnly Property ParameterName As String = String.Empty
    Public ReadOnly Property Value As Object = Nothing

    Public Sub New(Command_ As String,
                   ParameterName_ As String,
                   Value_ As Object)

        Command = Command_

        ParameterName = ParameterName_

        Value = Value_

    End Sub

End Class
End Namespace
