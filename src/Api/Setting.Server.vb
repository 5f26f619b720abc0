' Configuration ties one export run to an ExportMode that is fixed when the object is constructed.
' It exposes the remote directory paths of ExportStructure.Directories as instance properties, so
' callers reach every target folder through the same object that carries the mode. The mode also
' picks a local staging folder, and CleanTmp empties that folder. Both of those members are marked
' obsolete with the error flag, so any code that references them fails to compile.
Imports Atlas.Extensions

Namespace Api

    Public NotInheritable Class Configuration

        ''' <summary>
        ''' Each RemoteDirectory_ property only forwards to the shared Directories value, so the
        ''' result is the same for every instance and every mode. As built there, the path is
        ''' lowercased and starts with the remote separator.
        ''' </summary>
        Public ReadOnly Property RemoteDirectory_Data As String
            Get
                Return ExportStructure.Directories.Data
            End Get
        End Property

        Public ReadOnly Property RemoteDirectory_Historie As String
            Get
                Return ExportStructure.Directories.Historie
            End Get
        End Property

        Public ReadOnly Property RemoteDirectory_Install As String
            Get
                Return ExportStructure.Directories.Install
            End Get
        End Property

        Public ReadOnly Property RemoteDirectory_PDF As String
            Get
                Return ExportStructure.Directories.PDF
            End Get
        End Property

        Public ReadOnly Property RemoteDirectory_Public As String
            Get
                Return ExportStructure.Directories.Public
            End Get
        End Property

        Public ReadOnly Property RemoteDirectory_Website As String
            Get
                Return ExportStructure.Directories.Website
            End Get
        End Property

        ''' <summary>
        ''' Ordner zum Zwischenlagern der Daten vor dem Upload.
        ''' </summary>
        <Obsolete("Nicht mehr verwendet.", True)>
        Public ReadOnly Property LocalTmpDirectory As IO.DirectoryInfo
            Get
                ' Server and both customer modes share the same Export folder under the temp path,
                ' Website uses its own folder there, and Local goes to the desktop; any mode not
                ' listed yields Nothing.
                Select Case Mode
                    Case ExportMode.Server
                        Return New IO.DirectoryInfo(IO.Path.Combine(IO.Path.GetTempPath(), Application.ProductName, "Export"))

                    Case ExportMode.Local
                        Return New IO.DirectoryInfo(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "Quartierverwaltung Export"))

                    Case ExportMode.Website
                        Return New IO.DirectoryInfo(IO.Path.Combine(IO.Path.GetTempPath(), Application.ProductName, "Website"))

                    Case ExportMode.CustomerServer, ExportMode.CustomerWebsite
                        Return New IO.DirectoryInfo(IO.Path.Combine(IO.Path.GetTempPath(), Application.ProductName, "Export"))

                    Case Else
                        Return Nothing
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Only the constructor sets this, so Mode cannot change after construction.
        ''' </summary>
        Private Property FieldMode As ExportMode

        ''' <summary>
        ''' Modus in dem die Exportdaten gesichert werden sollen.
        ''' </summary>
        Public ReadOnly Property Mode As ExportMode
            Get
                Return FieldMode
            End Get
        End Property

        Public Sub New(Mode As ExportMode)
            FieldMode = Mode
        End Sub

        <Obsolete("Nicht mehr verwendet.", True)>
        Public Sub CleanTmp()
            With LocalTmpDirectory
                If (.Exists) Then
                    ' Files are collected from all subdirectories and handled one by one, and the
                    ' directories themselves are left in place. When the folder does not exist, it
                    ' is created instead, so later writes have a target.
                    For Each fi As IO.FileInfo In .GetFiles("*.*", IO.SearchOption.AllDirectories).Where(Function(q) q IsNot Nothing)
                        fi.TryDelete()
                    Next
                Else
                    .Create()
                End If
            End With
        End Sub

    End Class

End Namespace
