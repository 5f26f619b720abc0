' Holds one permit record read from a data row, on top of the BetriebItem fields, and fetches its
' attachment. GetFile checks the key and link, builds the download URL from GenehmigungID, and
' writes the response bytes to the desktop or temp folder under the name taken from PDFLink. It
' then calls CheckFile, which scans the saved file as text for known service error lines. GetFile
' shows a matching line instead of opening the file. OutputFile and CheckResult are per-instance
' state shared by these two methods.
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports System.Net.Http
Imports MySqlConnector
Imports Atlas.Databases
Imports Atlas.Api
Imports Atlas.Quartier
Imports System.IO
Imports Atlas.Extensions
Imports Atlas.FileManager
Imports Atlas.Functions
Imports Atlas.Common


Public NotInheritable Class GenehmigungItem
    Inherits BetriebItem

    Public ReadOnly Property GenehmigungID As Integer = 0
    Public ReadOnly Property GueltigBis As Date
    Public ReadOnly Property PDFLink As String = String.Empty
    Public ReadOnly Property FlaecheFreiland As Single = 0
    Public ReadOnly Property FlaecheGewaechshaus As Single = 0
    Public ReadOnly Property Zusatztext As String = String.Empty
    Public ReadOnly Property Bemerkung As String = String.Empty
    Public ReadOnly Property Verwendbar As Boolean = False
    Public ReadOnly Property ErstelltAm As Date
    Public ReadOnly Property MittelID As Integer = 0
    Public ReadOnly Property MittelBezeichnung As String = String.Empty

    Private Property OutputFile As IO.FileInfo = Nothing
    ''' <summary>
    ''' Empty means the last downloaded file passed CheckFile; otherwise it holds the line
    ''' recognised as an error.
    ''' </summary>
    Private Property CheckResult As String = String.Empty

    Public ReadOnly Property FileName As String
        Get
            ' Path.GetFileName can throw for a link with characters invalid in a path; returning
            ' empty then makes GetFile stop at its FileName check.
            Try

                Return If(PDFLink.IsEmptyOrNothing, String.Empty, IO.Path.GetFileName(PDFLink))
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
    End Property

    Public ReadOnly Property PdfLinkParts As IEnumerable(Of String)
        Get
            ' Splits the link at each remote separator and drops empty pieces, so a leading,
            ' trailing or doubled separator adds no blank part; a missing link gives an empty
            ' sequence.
            Return If(PDFLink.IsEmptyOrNothing, Enumerable.Empty(Of String), PDFLink.Split({RemoteDirectorySeparatorChar}, StringSplitOptions.RemoveEmptyEntries))

        End Get
    End Property


    Public Sub New()
        ' Default validity is 30 April three years ahead: in year Y the value is 30 April of Y+3,
        ' with no time part.
        _GueltigBis = New Date(Date.Now.Year + 3, 4, 30).Date
        _ErstelltAm = Date.Now
    End Sub

    ''' <summary>
    ''' BetriebItem fills its own fields from the row first, then each column here is read by name
    ''' into its backing field.
    ''' </summary>
    Protected Friend Sub New(Row As DataRow)
        MyBase.New(Row)

        _GenehmigungID = Row.GetValue("GenehmigungID", GenehmigungID, False)
        _GueltigBis = Row.GetValue("GueltigBis", GueltigBis, False)
        _PDFLink = Row.GetValue("PDFLink", PDFLink, False)
        _FlaecheFreiland = Row.GetValue("FlaecheFreiland", FlaecheFreiland, False)
        _FlaecheGewaechshaus = Row.GetValue("FlaecheGewaechshaus", FlaecheGewaechshaus, False)
        _Zusatztext = Row.GetValue("Zusatztext", Zusatztext, False)
        _Bemerkung = Row.GetValue("Bemerkung", Bemerkung, False)
        _Verwendbar = Row.GetValue("Verwendbar", Verwendbar, False)
        _ErstelltAm = Row.GetValue("ErstelltAm", ErstelltAm, False)
        _MittelID = Row.GetValue("MittelID", MittelID, False)
        _MittelBezeichnung = Row.GetValue("MittelBezeichnung", MittelBezeichnung, False)
    End Sub

    ''' <summary>
    ''' Each failed precondition shows an error box and returns without touching the disk; later
    ''' failures are also reported as a message by the Catch, so nothing reaches the caller.
    ''' </summary>
    Public Sub GetFile(SaveToDesktop As Boolean)
        If ApiKey.IsEmptyOrNothing Then
            MessageBox.Show("ApiKey wurde nicht initialisiert.", GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        If PDFLink.IsEmptyOrNothing Then
            MessageBox.Show("Es wurde kein Anhang gefunden.", GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        If FileName.IsEmptyOrNothing Then
            MessageBox.Show("FileName wurde nicht initialisiert.", GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim apiUrlGenerator As New ApiUrlGenerator(ApiKey)
        Dim currentApiUrl As Uri = apiUrlGenerator.GetUrl(ApiUrlGenerator.ApiParameter.GetGenehmigungAnhang, GenehmigungID)
        Dim outputDirInfo As New DirectoryInfo(If(SaveToDesktop, Environment.GetFolderPath(Environment.SpecialFolder.Desktop), IO.Path.GetTempPath))
        ' The target name depends only on the link, so a repeat download into the same folder
        ' replaces the earlier file.
        OutputFile = New FileInfo(Path.Combine(outputDirInfo.FullName, FileName))

        Try
            OutputFile.CreateDirectory
            OutputFile.TryDelete
            Using client As HttpClient = New HttpClient
                client.AddDefaultUserAgent
                ' Blocks until the download finishes; an HTTP failure comes out as an exception
                ' and ends in the Catch below.
                Dim data As Byte() = client.GetByteArrayAsync(currentApiUrl).Result

                ' An empty response writes nothing; if no file then exists at the path, opening it
                ' in CheckFile throws and the Catch reports it.
                If Not data Is Nothing AndAlso data.Length > 0 Then
                    Using m As MemoryStream = New MemoryStream(data)
                        ' Save to disk
                        Using fs As FileStream = New FileStream(OutputFile.FullName, FileMode.Create, FileAccess.Write)
                            m.WriteTo(fs)
                        End Using
                    End Using
                End If
            End Using

            ' Must run after the file is written, because it reads OutputFile from disk to catch
            ' an error text saved in place of the attachment.
            CheckFile()

            If Not CheckResult.IsEmptyOrNothing Then
                MessageBox.Show("Fehler beim Laden der Datei: " & Cnst.CrLf & Cnst.CrLf & CheckResult, GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return
            End If

            OutputFile.Show

        Catch ex As Exception
            MessageBox.Show(ex.Message, GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Reads the file as text, line by line. Each non-empty line goes into CheckResult and stays
    ''' there only if it contains one of the listed messages, which ends the loop. Example: a first
    ''' line "Ungültiger Api Key" leaves that line in CheckResult, while a PDF whose lines match
    ''' none ends with CheckResult empty.
    ''' </summary>
    Private Sub CheckFile()
        If OutputFile Is Nothing Then
            CheckResult = "OutputFile wurde nicht initialisiert."
            Exit Sub
        End If

        CheckResult = String.Empty

        Using sr As StreamReader = New StreamReader(OutputFile.FullName)

            While sr.Peek() >= 0

                Dim zeile As String = sr.ReadLine()

                If zeile.IsEmptyOrNothing Then Continue While

                CheckResult = zeile

                If zeile.Contains("Ungültiger Api Key") Then
                    Exit While
                End If

                If zeile.Contains("Ungültige Kundennummer ") Then
                    Exit While
                End If

                If zeile.Contains("Data not found") Then
                    Exit While
                End If

                If zeile.Contains("Customerfile not exists (Genehmigung)") Then
                    Exit While
                End If

                If zeile.Contains("Data not found (Genehmigung)") Then
                    Exit While
                End If

                If zeile.Contains("PDF File not exists") Then
                    Exit While
                End If

                If zeile.Contains("Customerfile not exists (Historie)") Then
                    Exit While
                End If

                If zeile.Contains("Data not found (Historie)") Then
                    Exit While
                End If

                If zeile.Contains("PDF File not exists") Then
                    Exit While
                End If

                If zeile.Contains("File not exists") Then
                    Exit While
                End If

                ' No listed message matched, so the line is dropped before the next one is read.
                CheckResult = String.Empty

            End While

        End Using
    End Sub

End Class
