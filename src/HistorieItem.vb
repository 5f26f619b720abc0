' Holds one history entry with its category and fetches its attachment. GetFile takes an API key,
' builds the download URL from HistorieID, and saves the response bytes to the desktop or temp
' folder under the name taken from AnhangLink. It then runs CheckFile, which reads the saved file
' as text and keeps any line holding a known service error in CheckResult. GetFile shows that line
' instead of opening the file. OutputFile and CheckResult carry state from one method to the
' other.
Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.IO
Imports MySqlConnector
Imports Atlas.Databases
Imports Atlas.Api
Imports Atlas.Quartier
Imports Atlas.Extensions
Imports Atlas.FileManager
Imports Atlas.Functions
Imports Atlas.Common

Public NotInheritable Class HistorieItem

    Public ReadOnly Property HistorieID As Integer = 0
    Public ReadOnly Property Sichtbar As Boolean = False

    Public ReadOnly Property DatumUhrzeit As Date
    Public ReadOnly Property Version As String = String.Empty
    Public ReadOnly Property Beschreibung As String = String.Empty
    Public ReadOnly Property AnhangLink As String = String.Empty

    Public ReadOnly Property HistorieKategorieID As Integer = 0
    Public ReadOnly Property HistorieKategorie As String = String.Empty
    Public ReadOnly Property KategorieBeschreibung As String = String.Empty

    ''' <summary>
    ''' Stays Nothing until GetFile sets it; CheckFile reports that case through CheckResult instead
    ''' of throwing.
    ''' </summary>
    Private Property OutputFile As IO.FileInfo = Nothing
    Private Property CheckResult As String = String.Empty

    Public ReadOnly Property FileName As String
        Get
            Try

                ' An invalid path in AnhangLink makes GetFileName throw; the empty result then
                ' stops GetFile at its FileName check.
                Return If(AnhangLink.IsEmptyOrNothing, String.Empty, IO.Path.GetFileName(AnhangLink))
            Catch ex As Exception
                Return String.Empty
            End Try
        End Get
    End Property

    Public ReadOnly Property KategorieVersion As String
        Get
            ' Example: category "Update" and version "2.1" give "Update - 2.1"; an empty part
            ' still leaves the " - " separator.
            Return $"{HistorieKategorie} - {Version}"
        End Get
    End Property

    Public ReadOnly Property IsRtfText As Boolean
        Get
            ' A description wrapped in braces, as RTF text such as "{\rtf1 ...}" is, counts as
            ' RTF; And evaluates both checks every time.
            Return (Beschreibung.StartsWith("{") And Beschreibung.EndsWith("}"))
        End Get
    End Property

    Public Sub New()
        _DatumUhrzeit = Date.Now
    End Sub

    ''' <summary>
    ''' With a Nothing row every default stays, and DatumUhrzeit keeps Date's default value rather
    ''' than the current time set by the parameterless constructor.
    ''' </summary>
    Protected Friend Sub New(Row As DataRow)
        If Row Is Nothing Then Exit Sub

        _HistorieID = Row.GetValue("HistorieID", HistorieID, False)
        _Sichtbar = Row.GetValue("Sichtbar", Sichtbar, False)
        _DatumUhrzeit = Row.GetValue("DatumUhrzeit", DatumUhrzeit, False)
        _Version = Row.GetValue("Version", Version, False)
        _Beschreibung = Row.GetValue("Beschreibung", Beschreibung, False)
        _AnhangLink = Row.GetValue("AnhangLink", AnhangLink, False)
        _HistorieKategorieID = Row.GetValue("HistorieKategorieID", HistorieKategorieID, False)
        ' The category name is read from the column Kategorie, not from one named
        ' HistorieKategorie.
        _HistorieKategorie = Row.GetValue("Kategorie", HistorieKategorie, False)
        _KategorieBeschreibung = Row.GetValue("KategorieBeschreibung", KategorieBeschreibung, False)
    End Sub

    Public Sub GetFile(ApiKey As String, SaveToDesktop As Boolean)
        ' The key comes with each call; Nothing is turned into empty so the check below reports it
        ' as missing instead of failing on a null.
        If ApiKey Is Nothing Then ApiKey = String.Empty

        If ApiKey.IsEmptyOrNothing Then
            MessageBox.Show("ApiKey wurde nicht initialisiert.", GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        If AnhangLink.IsEmptyOrNothing Then
            MessageBox.Show("Es wurde kein Anhang gefunden.", GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        If FileName.IsEmptyOrNothing Then
            MessageBox.Show("FileName wurde nicht initialisiert.", GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End If

        Dim apiUrlGenerator As New ApiUrlGenerator(ApiKey)
        Dim currentApiUrl As Uri = apiUrlGenerator.GetUrl(ApiUrlGenerator.ApiParameter.GetHistorieAnhang, HistorieID)
        Dim outputDirInfo As New DirectoryInfo(If(SaveToDesktop, Environment.GetFolderPath(Environment.SpecialFolder.Desktop), IO.Path.GetTempPath))
        ' Desktop or temp folder plus the attachment's file name; an existing file of that name is
        ' removed by the steps below before writing.
        OutputFile = New FileInfo(Path.Combine(outputDirInfo.FullName, FileName))

        Try
            OutputFile.CreateDirectory
            OutputFile.TryDelete
            Using client As HttpClient = New HttpClient
                client.AddDefaultUserAgent
                ' Waits on the download; a failed request raises an exception that the Catch shows
                ' as a message.
                Dim data As Byte() = client.GetByteArrayAsync(currentApiUrl).Result

                ' With no bytes nothing is written; if no file is then found at the path, the read
                ' in CheckFile throws and ends in the Catch.
                If Not data Is Nothing AndAlso data.Length > 0 Then
                    Using m As MemoryStream = New MemoryStream(data)
                        ' Save to disk
                        Using fs As FileStream = New FileStream(OutputFile.FullName, FileMode.Create, FileAccess.Write)
                            m.WriteTo(fs)
                        End Using
                    End Using
                End If
            End Using

            ' Runs after the write because the service's error answer is saved like an attachment
            ' and can only be told apart by its text.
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
    ''' Stops at the first non-empty line that contains a listed message and leaves that line in
    ''' CheckResult. Example: a file holding "Data not found (Historie)" is reported with that text,
    ''' while a file with no such line leaves CheckResult empty and GetFile opens it.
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

                ' This line matched no message, so the result is cleared and reading goes on.
                CheckResult = String.Empty

            End While

        End Using
    End Sub

End Class
