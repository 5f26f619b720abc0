' Stand-in for the maker's framework "Atlas": Atlas.Dialog (file and folder dialogs, known file
' types), Atlas.Assets (toolbar images, blank placeholders) and Atlas.DbConnection.LocalDb (a
' connection profile stored in the local database).

Imports System.Collections.ObjectModel

Namespace Atlas.Dialog

    Public Enum FileTypeValue
        Access2010
        Sqlite
        Excel
        PDF_File
        TIF_File
        Image_PNG
        Image_Screenshot
        Image_JPG
        Image_GIF
        Image_Icon
        Video_MPEG4
        Document_PlainText
        Document_XLS
        Document_PDF
        Document_DOC_Office97_2003
        Document_XLSX
        Document_DOCX
        Document_ODS
        Document_ODT
        Document_PPTX
        Document_ODP
        Document_CSV
        Audio_OGG
        Audio_WMA
        Archive_ZIP
        Object_XML
        Object_JSON
        Desktop_Application
        Link
        File_Config
        File_Lizenz
        Scriptsprache_VisualBasic
        Scriptsprache_HTML
        Scriptsprache_CSS
        Sourcecode_SQL
    End Enum

    ''' <summary>A file type with its extension (with dot) and description.</summary>
    Public NotInheritable Class FileType
        Implements IComparable

        Public ReadOnly Property Value As FileTypeValue
        Public ReadOnly Property Extension As String
        Public ReadOnly Property Description As String

        Public Sub New(Value As FileTypeValue, Extension As String, Description As String)
            Me.Value = Value : Me.Extension = Extension : Me.Description = Description
        End Sub

        ''' <summary>The filter of a file dialog, e.g. "SQLite (*.sqlite)|*.sqlite".</summary>
        Public ReadOnly Property Filter As String
            Get
                Return $"{Description} (*{Extension})|*{Extension}"
            End Get
        End Property

        Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
            Return String.Compare(Extension, TryCast(obj, FileType)?.Extension, StringComparison.OrdinalIgnoreCase)
        End Function

        Public Overrides Function ToString() As String
            Return Extension
        End Function
    End Class

    Public NotInheritable Class FileTypeCollection
        Inherits ReadOnlyCollection(Of FileType)

        Private Shared ReadOnly Known As (FileTypeValue, String, String)() = {
            (FileTypeValue.Access2010, ".accdb", "Access"), (FileTypeValue.Sqlite, ".sqlite", "SQLite"),
            (FileTypeValue.Excel, ".xlsx", "Excel"), (FileTypeValue.PDF_File, ".pdf", "PDF"),
            (FileTypeValue.TIF_File, ".tif", "TIF"), (FileTypeValue.Image_PNG, ".png", "PNG"),
            (FileTypeValue.Image_Screenshot, ".bmp", "Bitmap"), (FileTypeValue.Image_JPG, ".jpg", "JPG"),
            (FileTypeValue.Image_GIF, ".gif", "GIF"), (FileTypeValue.Image_Icon, ".ico", "Icon"),
            (FileTypeValue.Video_MPEG4, ".mp4", "MPEG-4"), (FileTypeValue.Document_PlainText, ".txt", "Text"),
            (FileTypeValue.Document_XLS, ".xls", "Excel 97-2003"), (FileTypeValue.Document_PDF, ".pdf", "PDF"),
            (FileTypeValue.Document_DOC_Office97_2003, ".doc", "Word 97-2003"), (FileTypeValue.Document_XLSX, ".xlsx", "Excel"),
            (FileTypeValue.Document_DOCX, ".docx", "Word"), (FileTypeValue.Document_ODS, ".ods", "Calc"),
            (FileTypeValue.Document_ODT, ".odt", "Writer"), (FileTypeValue.Document_PPTX, ".pptx", "PowerPoint"),
            (FileTypeValue.Document_ODP, ".odp", "Impress"), (FileTypeValue.Document_CSV, ".csv", "CSV"),
            (FileTypeValue.Audio_OGG, ".ogg", "OGG"), (FileTypeValue.Audio_WMA, ".wma", "WMA"),
            (FileTypeValue.Archive_ZIP, ".zip", "ZIP"), (FileTypeValue.Object_XML, ".xml", "XML"),
            (FileTypeValue.Object_JSON, ".json", "JSON"), (FileTypeValue.Desktop_Application, ".exe", "Programm"),
            (FileTypeValue.Link, ".lnk", "Verknüpfung"), (FileTypeValue.File_Config, ".config", "Konfiguration"),
            (FileTypeValue.File_Lizenz, ".lic", "Lizenz"), (FileTypeValue.Scriptsprache_VisualBasic, ".vb", "Visual Basic"),
            (FileTypeValue.Scriptsprache_HTML, ".html", "HTML"), (FileTypeValue.Scriptsprache_CSS, ".css", "CSS"),
            (FileTypeValue.Sourcecode_SQL, ".sql", "SQL")}

        Public Sub New()
            MyBase.New(Known.Select(Function(k) New FileType(k.Item1, k.Item2, k.Item3)).ToList)
        End Sub

        Public Shared Function GetByValue(Value As FileTypeValue) As FileType
            Return New FileTypeCollection().FirstOrDefault(Function(f) f.Value = Value)
        End Function
    End Class

    Public NotInheritable Class Open
        ''' <summary>Asks for an existing file; Nothing when cancelled.</summary>
        Public Shared Function File(Title As String, FileType As FileTypeValue, DefaultFile As String) As IO.FileInfo
            Using d As New OpenFileDialog With {.Title = Title, .Filter = FileTypeCollection.GetByValue(FileType).Filter, .CheckFileExists = True}
                Return Show(d, DefaultFile)
            End Using
        End Function

        ''' <summary>Asks for a folder; Nothing when cancelled.</summary>
        Public Shared Function Folder(Title As String, DefaultPath As String) As IO.DirectoryInfo
            Using d As New FolderBrowserDialog With {.Description = Title, .SelectedPath = DefaultPath}
                Return If(d.ShowDialog() = DialogResult.OK, New IO.DirectoryInfo(d.SelectedPath), Nothing)
            End Using
        End Function

        Friend Shared Function Show(d As FileDialog, DefaultFile As String) As IO.FileInfo
            If Not String.IsNullOrEmpty(DefaultFile) Then
                d.InitialDirectory = IO.Path.GetDirectoryName(DefaultFile)
                d.FileName = IO.Path.GetFileName(DefaultFile)
            End If
            Return If(d.ShowDialog() = DialogResult.OK, New IO.FileInfo(d.FileName), Nothing)
        End Function
    End Class

    Public NotInheritable Class Save
        ''' <summary>Asks for a file to write; Nothing when cancelled.</summary>
        Public Shared Function File(Title As String, FileType As FileTypeValue, DefaultFile As String) As IO.FileInfo
            Using d As New SaveFileDialog With {.Title = Title, .Filter = FileTypeCollection.GetByValue(FileType).Filter}
                Return Open.Show(d, DefaultFile)
            End Using
        End Function
    End Class

End Namespace

Namespace Atlas.Assets.Settings

    ''' <summary>Toolbar images: blank placeholders.</summary>
    Public NotInheritable Class Images
        Public Shared ReadOnly Property Save As Image = New Bitmap(16, 16)
        Public Shared ReadOnly Property AddNew As Image = New Bitmap(16, 16)
        Public Shared ReadOnly Property Copy As Image = New Bitmap(16, 16)
        Public Shared ReadOnly Property Delete As Image = New Bitmap(16, 16)
    End Class

End Namespace

Namespace Atlas.DbConnection.LocalDb

    ''' <summary>A server connection kept as a profile (SettingsID, Description) in the local database.</summary>
    Public Class Connection
        Inherits Connector.Connection

        Public Property SettingsID As Long
        Public Property Description As String = String.Empty

        Public Sub New(DatabaseType As DatabaseType)
            MyBase.New(DatabaseType)
        End Sub
    End Class

End Namespace
