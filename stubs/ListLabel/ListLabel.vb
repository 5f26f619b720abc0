' Stand-in for combit List & Label 23 (combit.ListLabel23), the commercial report renderer. It
' renders no report layout: an export writes the data it is given (one line per value or list
' item) into the target file, as PDF or TIF; preview, print and designer show the same lines in a
' plain window. It checks no licence and grants none.

Imports System.Drawing
Imports System.Text

Namespace combit.ListLabel23

    Public Enum LlProject
        List = 1
    End Enum

    Public Enum LlPrintMode
        Normal = 0
        Preview = 1
    End Enum

    Public Enum LlBoxType
        NormalMeter = 1
    End Enum

    Public Enum LlExportTarget
        Pdf = 0
        Tiff = 10
    End Enum

    Public Enum LlOption
        None = 0
    End Enum

    Public NotInheritable Class LlCore
        ''' <summary>The stand-in renders no layout, so no option changes what it writes.</summary>
        Public Sub LlSetOption(Option_ As LlOption, Value As Integer)
        End Sub
    End Class

    Public NotInheritable Class ExportConfiguration
        Public ReadOnly Property Target As LlExportTarget
        Public ReadOnly Property File As String
        Public Property ShowResult As Boolean
        ''' <summary>
        ''' The project file is dropped here, so this stub's export never depends on it, unlike List
        ''' &amp; Label, which lays the export out by that project. ShowResult is kept, but Export
        ''' never reads it, so the written file is never opened afterwards, as the real class does
        ''' when ShowResult is set.
        ''' </summary>
        Public Sub New(Target As LlExportTarget, File As String, ProjectFile As String)
            Me.Target = Target : Me.File = File
        End Sub
    End Class

    Public NotInheritable Class ListLabel
        Implements IDisposable

        Public Property LicensingInfo As String = String.Empty
        Public Property DataSource As Object
        Public Property AutoShowSelectFile As Boolean
        Public Property AutoProjectFile As String = String.Empty
        Public ReadOnly Property Core As New LlCore

        ''' <summary>The data as lines: each value, and each item of a list, on its own line.</summary>
        Public ReadOnly Property Lines As List(Of String)
            Get
                Dim Result As New List(Of String)
                If DataSource Is Nothing Then Return Result
                For Each Prop In DataSource.GetType.GetProperties
                    Dim Value = Prop.GetValue(DataSource)
                    If TypeOf Value Is IEnumerable AndAlso Not TypeOf Value Is String Then
                        Result.AddRange(CType(Value, IEnumerable).Cast(Of Object).Select(Function(q) CStr(q?.ToString)))
                    Else
                        Result.Add($"{Prop.Name}: {Value}")
                    End If
                Next
                Return Result
            End Get
        End Property

        Public Sub Export(Configuration As ExportConfiguration)
            If Configuration.Target = LlExportTarget.Tiff Then
                Using Page As New Bitmap(1240, 1754), g = Graphics.FromImage(Page), Font As New Font(FontFamily.GenericSansSerif, 12)
                    g.Clear(Color.White)
                    g.DrawString(String.Join(vbCrLf, Lines), Font, Brushes.Black, 60, 60)
                    Page.Save(Configuration.File, Imaging.ImageFormat.Tiff)
                End Using
            Else
                IO.File.WriteAllBytes(Configuration.File, Pdf(Lines))
            End If
        End Sub

        ''' <summary>A one-page PDF with the lines in Helvetica.</summary>
        Private Shared Function Pdf(Lines As IEnumerable(Of String)) As Byte()
            Dim Escape = Function(s As String) s.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)")
            Dim Content = "BT /F1 11 Tf 50 800 Td 14 TL " & String.Join(" ", Lines.Select(Function(l) $"({Escape(l)}) '")) & " ET"
            Dim Objects = {"<< /Type /Catalog /Pages 2 0 R >>", "<< /Type /Pages /Kids [3 0 R] /Count 1 >>",
                           "<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 4 0 R >> >> /Contents 5 0 R >>",
                           "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>",
                           $"<< /Length {Encoding.GetEncoding(1252).GetByteCount(Content)} >>{vbLf}stream{vbLf}{Content}{vbLf}endstream"}
            Dim Text As New StringBuilder("%PDF-1.4" & vbLf)
            Dim Offsets As New List(Of Integer)
            For i = 0 To Objects.Length - 1
                Offsets.Add(Encoding.GetEncoding(1252).GetByteCount(Text.ToString))
                Text.Append($"{i + 1} 0 obj{vbLf}{Objects(i)}{vbLf}endobj{vbLf}")
            Next
            Dim Xref = Encoding.GetEncoding(1252).GetByteCount(Text.ToString)
            Text.Append($"xref{vbLf}0 {Objects.Length + 1}{vbLf}0000000000 65535 f {vbLf}")
            For Each Offset In Offsets
                Text.Append($"{Offset:0000000000} 00000 n {vbLf}")
            Next
            Text.Append($"trailer{vbLf}<< /Size {Objects.Length + 1} /Root 1 0 R >>{vbLf}startxref{vbLf}{Xref}{vbLf}%%EOF{vbLf}")
            Return Encoding.GetEncoding(1252).GetBytes(Text.ToString)
        End Function

        Public Sub Design(Project As LlProject)
            Show($"Designer: {AutoProjectFile}")
        End Sub

        Public Sub Print(Project As LlProject, ProjectFile As String, ShowSelectFile As Boolean, Mode As LlPrintMode, BoxType As LlBoxType, ExportFileName As String, Collate As Boolean, PrinterName As String)
            Show($"{If(Mode = LlPrintMode.Preview, "Vorschau", "Druck")}: {ProjectFile}")
        End Sub

        ''' <summary>A plain window with the lines of the data.</summary>
        Private Sub Show(Title As String)
            Using f As New Form With {.Text = Title, .Size = New Size(800, 600), .StartPosition = FormStartPosition.CenterScreen, .KeyPreview = True}
                f.Controls.Add(New TextBox With {.Name = "tb_Lines", .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .Text = String.Join(vbCrLf, Lines)})
                AddHandler f.KeyDown, Sub(s, e) If e.KeyCode = Keys.Escape Then f.Close()
                f.ShowDialog()
            End Using
        End Sub

        ''' <summary>
        ''' This is empty in this stub, while the real class frees its print job on Dispose. Nothing
        ''' here depends on Dispose being called.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
