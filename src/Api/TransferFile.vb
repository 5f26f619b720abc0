' Represents one file for a transfer, backed by a WinSCP remote entry, a local FileInfo or a named
' byte array, with optional byte content alongside. The constructors fix which backing is set, and
' Source reads that back in a fixed priority. GetParts splits a path with the separator that fits
' that Source. GetRemoteFileName uses GetParts to drop the leading segments of a root path and
' rejoin what is left. Dispose only releases the byte content.
Imports Atlas.Extensions.Extensions_String
Imports Atlas.FileManager
Imports WinSCP

Namespace Api

    Friend NotInheritable Class TransferFile

        Implements IDisposable

#Region "Eigenschaften"

        Private Property FieldFileFullName As String = String.Empty

        Public Property FileFullName As String
            Get

                Return FieldFileFullName.ReplaceNothing

            End Get

            Set(value As String)

                FieldFileFullName = value

            End Set

        End Property

        ''' <summary>
        ''' Looks only at Data, so an instance built from a remote or local file alone stays invalid
        ''' until Data is assigned.
        ''' </summary>
        Public ReadOnly Property IsValid As Boolean
            Get

                Return Data IsNot Nothing AndAlso Data.Length > 0

            End Get
        End Property

        Public ReadOnly Property Source As TransferFileSource
            Get

                ' The order matters: a remote file wins over a local one, and a byte array counts
                ' only when no file object is set and it holds at least one byte. A name with
                ' empty or missing Data gives None.
                If RemoteFile IsNot Nothing Then Return TransferFileSource.Remote

                If LocalFile IsNot Nothing Then Return TransferFileSource.Local

                If Data IsNot Nothing AndAlso Data.Length > 0 Then Return TransferFileSource.ByteArray

                Return TransferFileSource.None

            End Get
        End Property

        Public ReadOnly Property Length As String
            Get

                ' This is display text, not a number: missing Data gives "0 Byte".
                Return CStr(If(Data IsNot Nothing, Data.Length, 0)) & " Byte"

            End Get
        End Property

        Public ReadOnly Property FileName As String
            Get

                ' Only the first constructor sets FileFullName. When Source is None, GetParts
                ' returns no parts, so this yields Nothing.
                Return GetParts(FileFullName).LastOrDefault

            End Get
        End Property

        Private Property FieldRemoteFile As RemoteFileInfo = Nothing
        Public ReadOnly Property RemoteFile As RemoteFileInfo
            Get

                Return FieldRemoteFile

            End Get
        End Property

        Private Property FieldLocalFile As IO.FileInfo = Nothing
        Public ReadOnly Property LocalFile As IO.FileInfo
            Get

                Return FieldLocalFile

            End Get
        End Property

        Public Property Data As Byte() = Nothing

#End Region

#Region "Life Circle"

        ''' <summary>
        ''' FileName is stored as the full path, and GetParts later splits it with the local
        ''' directory separator.
        ''' </summary>
        Protected Friend Sub New(FileName As String, Data As Byte())

            FileFullName = FileName
            Me.Data = Data

        End Sub

        ''' <summary>
        ''' Data is left empty, so Source is Remote but IsValid is False.
        ''' </summary>
        Protected Friend Sub New(RemoteFile As RemoteFileInfo)

            FieldRemoteFile = RemoteFile
            Data = Nothing

        End Sub

        Protected Friend Sub New(RemoteFile As RemoteFileInfo, Data As Byte())

            FieldRemoteFile = RemoteFile
            Me.Data = Data

        End Sub

        Protected Friend Sub New(LocalFile As IO.FileInfo)

            FieldLocalFile = LocalFile
            Data = Nothing

        End Sub
        Protected Friend Sub New(LocalFile As IO.FileInfo, Data As Byte())

            FieldLocalFile = LocalFile
            Me.Data = Data

        End Sub

#End Region

        ''' <summary>
        ''' The Local and ByteArray cases split on the local separator, the Remote case on the
        ''' remote one, and None returns no parts.
        ''' </summary>
        Private Function GetParts(value As String) As IEnumerable(Of String)

            If value.IsEmptyOrNothing Then Return Enumerable.Empty(Of String)

            Select Case Source

                Case TransferFileSource.ByteArray

                    Return value.Split({IO.Path.DirectorySeparatorChar}, StringSplitOptions.RemoveEmptyEntries)

                Case TransferFileSource.Local

                    Return value.Split({IO.Path.DirectorySeparatorChar}, StringSplitOptions.RemoveEmptyEntries)

                Case TransferFileSource.Remote

                    Return value.Split({FileManager.Utilities.RemoteDirectorySeparatorChar}, StringSplitOptions.RemoveEmptyEntries)

            End Select

            Return Enumerable.Empty(Of String)

        End Function

        Public Function GetRemoteFileName(RootPath As String) As String

            If RootPath.IsEmptyOrNothing Then Return Nothing

            Select Case Source

                Case TransferFileSource.ByteArray

                    If FileFullName.IsEmptyOrNothing Then Return Nothing

                    ' Only the number of root segments is used; their text is not compared. Worked
                    ' on Windows, root "C:\Data" gives 2 parts, so "C:\Data\Sub\a.txt" keeps
                    ' {"Sub","a.txt"}, joined as Sub, remote separator, a.txt.
                    Dim PathDifference = GetParts(FileFullName).Skip(GetParts(RootPath).Count)

                    Return String.Join(FileManager.Utilities.RemoteDirectorySeparatorChar, PathDifference)

                Case TransferFileSource.Local

                    If LocalFile Is Nothing Then Return Nothing

                    Dim PathDifference = GetParts(LocalFile.FullName).Skip(GetParts(RootPath).Count)

                    ' Unlike the other cases, the result here is joined with the local separator.
                    Return String.Join(IO.Path.DirectorySeparatorChar, PathDifference)

                Case TransferFileSource.Remote

                    If RemoteFile Is Nothing Then Return Nothing

                    Dim PathDifference = GetParts(RemoteFile.FullName).Skip(GetParts(RootPath).Count)

                    Return String.Join(FileManager.Utilities.RemoteDirectorySeparatorChar, PathDifference)

            End Select

            ' Only reached when Source is None, which gives an empty string rather than Nothing.
            Return String.Empty

        End Function

#Region "IDisposable Support"

        ' So erkennen Sie überflüssige Aufrufe
        Private disposedValue As Boolean

        ' Dispose-Methode überschreiben, um verwaltete Ressourcen freizugeben, wenn Dispose explizit aufgerufen wird
        Private Sub Dispose(disposing As Boolean)

            If Not disposedValue Then

                If disposing Then

                End If


                ' Runs whether or not disposing is True. Because disposedValue is checked first, a
                ' second call does nothing.
                Data = Nothing

                disposedValue = True

            End If

        End Sub

        ' Dispose-Methode aufrufen, um Bereinigungscode zu definieren
        Public Sub Dispose() Implements IDisposable.Dispose

            ' Ändern Sie diesen Code nicht. Fügen Sie Bereinigungscode in die obige Dispose(disposing As Boolean)-Methode ein.

            Dispose(True)

            GC.SuppressFinalize(Me)

        End Sub

#End Region

    End Class

End Namespace
