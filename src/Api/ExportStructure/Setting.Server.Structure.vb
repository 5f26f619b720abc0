Imports Atlas

Namespace Api.ExportStructure

    ''' <summary>
    ''' Has only Shared members. Every remote path is rooted at the separator and lowercased.
    ''' </summary>
    Public Structure Directories

        ''' <summary>
        ''' Prepends the separator, then joins the parts. With "/" as separator, ("pdf",
        ''' "AnhangUploads") gives "/pdf/AnhangUploads", and an empty call gives just the separator.
        ''' </summary>
        Private Shared Function BuildRemotePath(ParamArray path() As String) As String
            Return FileManager.Utilities.RemoteDirectorySeparatorChar & String.Join(FileManager.Utilities.RemoteDirectorySeparatorChar, path)
        End Function

        ''' <summary>
        ''' Wurzelverzeichnis.
        ''' </summary>
        Public Shared ReadOnly Property Root As String
            Get
                Return "/"
            End Get
        End Property

        ''' <summary>
        ''' Verzeichnis in dem sich die eigentlichen Daten befinden.
        ''' </summary>
        Public Shared ReadOnly Property Data As String
            Get
                Return BuildRemotePath("Data").ToLower
            End Get
        End Property

        ''' <summary>
        ''' Verzeichnis in dem sich das Langzeitarchiv befindet.
        ''' </summary>
        Public Shared ReadOnly Property Historie As String
            Get
                ' With "/" as separator this lowers to "/pdf/anhanguploads", which is a subfolder
                ' of PDF.
                Return BuildRemotePath("pdf", "AnhangUploads").ToLower
            End Get
        End Property

        ''' <summary>
        ''' Verzeichnis das von der Update-Funktion verwendet wird.
        ''' </summary>
        Public Shared ReadOnly Property Install As String
            Get
                Return BuildRemotePath("install").ToLower
            End Get
        End Property

        ''' <summary>
        ''' Verzeichnis in das die PDF Dateien der Genehmigungen hochgeladen werden sollen.
        ''' </summary>
        Public Shared ReadOnly Property PDF As String
            Get
                ' Lowered to "/pdf" whatever the spelling here, which is the same folder Historie
                ' sits under.
                Return BuildRemotePath("PDF").ToLower
            End Get
        End Property

        ''' <summary>
        ''' Verzeichnis mit allgemein abrufbaren Ressourcen (♥).
        ''' </summary>
        Public Shared ReadOnly Property [Public] As String
            Get
                Return BuildRemotePath("public").ToLower
            End Get
        End Property

        ''' <summary>
        ''' Website Data (Genehmigungen).
        ''' </summary>
        Public Shared ReadOnly Property Website As String
            Get
                Return BuildRemotePath("website").ToLower
            End Get
        End Property

    End Structure

End Namespace
