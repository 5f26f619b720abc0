' Represents one Mittel with the stored path of its Behandlungsliste and fetches that document
' from the Quartier API. GetFile builds the download URL from the API key and MittelID, writes the
' response to the desktop or the temp folder under the stored file name, then calls CheckFile,
' which scans the written file for known error texts the service may return instead of a document.
' OutputFile and CheckResult carry the state between these two steps; the file is opened only when
' CheckResult stays empty.
Option Explicit On
Option Infer On
Option Strict On

Imports System.Windows.Forms
Imports Atlas
Imports Atlas.Common
Imports Atlas.Common.Cnst
Imports Atlas.Common.DefaultValues
Imports Atlas.Extensions
Public NotInheritable Class BehandlungslisteItem

   ''' <summary>
   ''' Expects a non-null row; OutputFile and CheckResult stay empty until GetFile runs.
   ''' </summary>
   Protected Friend Sub New(ByVal Row As DataRow)
      MittelID = 0
      MittelBezeichnung = String.Empty
      Behandlungsliste = String.Empty
      OutputFile = Nothing
      CheckResult = String.Empty

      MittelID = Row.GetValue(NameOf(MittelID), MittelID)
      MittelBezeichnung = Row.GetValue(NameOf(MittelBezeichnung), MittelBezeichnung)
      Behandlungsliste = Row.GetValue(NameOf(Behandlungsliste), Behandlungsliste)
   End Sub

   Public ReadOnly Property MittelID As Integer

   Public ReadOnly Property MittelBezeichnung As String

   Public ReadOnly Property Behandlungsliste As String

   Private Property OutputFile As IO.FileInfo

   ''' <summary>
   ''' Last segment of the stored path, e.g. C:\Listen\A12.pdf gives A12.pdf; any exception from
   ''' path parsing yields an empty string, which GetFile rejects.
   ''' </summary>
   Public ReadOnly Property FileName As String
      Get
         Try
            Return If(Behandlungsliste.IsEmptyOrNothing, String.Empty, IO.Path.GetFileName(Behandlungsliste))
         Catch ex As Exception
            Return String.Empty
         End Try
      End Get
   End Property

   Private Property CheckResult As String

   Public Sub GetFile(ByVal ApiKey As String, ByVal SaveToDesktop As Boolean)
      If ApiKey.IsEmptyOrNothing Then
         MessageBox.Show("ApiKey wurde nicht initialisiert.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
         Exit Sub
      End If

      If Behandlungsliste.IsEmptyOrNothing Then
         MessageBox.Show("Es wurde keine Behandlungsliste gefunden.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
         Exit Sub
      End If

      If FileName.IsEmptyOrNothing Then
         MessageBox.Show("FileName wurde nicht initialisiert.", Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
         Exit Sub
      End If

      ' The download is keyed by MittelID alone; the stored path only supplies the local file
      ' name.
      Dim apiUrl As Uri = New Atlas.Quartier.ApiUrlGenerator(ApiKey).GetUrl(Atlas.Quartier.ApiUrlGenerator.ApiParameter.Mittel, MittelID)
      Dim DirectoryPath As String
      Dim DirectoryInfo As IO.DirectoryInfo
      If SaveToDesktop Then
         DirectoryPath = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
         DirectoryInfo = New IO.DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
      Else
         DirectoryPath = IO.Path.GetTempPath()
         DirectoryInfo = New IO.DirectoryInfo(IO.Path.GetTempPath)
      End If

      OutputFile = New IO.FileInfo(IO.Path.Combine(DirectoryPath, FileName))

      Try

         With OutputFile
            .CreateDirectory()
            .TryDelete()
         End With

         Using MyHttpClient As New Net.Http.HttpClient
            MyHttpClient.AddDefaultUserAgent()
            ' Result blocks until the download finishes; failures arrive wrapped in an
            ' AggregateException and end in the outer Catch.
            Dim fileByteArray As Byte() = MyHttpClient.GetByteArrayAsync(apiUrl).Result

            ' An empty response writes no content.
            If fileByteArray IsNot Nothing AndAlso fileByteArray.Length > 0 Then
               Using StreamFile As New IO.MemoryStream(fileByteArray)
                  ' FileMode.Create truncates an existing file of the same name.
                  Using fileStream As New IO.FileStream(OutputFile.FullName, IO.FileMode.Create, IO.FileAccess.Write)
                     StreamFile.WriteTo(fileStream)
                  End Using
               End Using
            End If

         End Using

         ' Runs after the streams are disposed, so the file is closed before it is read back.
         CheckFile()

         If CheckResult.Length > 0 Then
            MessageBox.Show("Fehler beim Laden der Datei: " & CrLf & CrLf & CheckResult, Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
         End If

         OutputFile.Show()
      Catch ex As Exception
         MessageBox.Show(ex.Message, Functions.Atlas.GetMethodName(), MessageBoxButtons.OK, MessageBoxIcon.Error)
      End Try

   End Sub

   ''' <summary>
   ''' Reads the file as text line by line, skipping blank lines; a line stays in CheckResult only
   ''' if it contains one of the error markers, so the result is the first matching line or empty. A
   ''' line such as Data not found (Historie) already stops at the plain Data not found test, with
   ''' the same outcome.
   ''' </summary>
   Private Sub CheckFile()
      If OutputFile Is Nothing Then
         CheckResult = "OutputFile wurde nicht initialisiert."
         Exit Sub
      End If

      Dim Zeile As String = String.Empty
      ' Reset so a message from an earlier call does not survive.
      CheckResult = String.Empty

      Using sr As New IO.StreamReader(OutputFile.FullName)
         While sr.Peek >= 0
            Zeile = sr.ReadLine
            If Zeile Is Nothing Then Continue While
            If Zeile.Length = 0 Then Continue While
            CheckResult = Zeile

            If Zeile.Contains("Ungültiger Api Key") Then
               Exit While
            ElseIf Zeile.Contains("Ungültige Kundennummer ") Then
               Exit While
            ElseIf Zeile.Contains("Data not found") Then
               Exit While
            ElseIf Zeile.Contains("Customerfile not exists (Genehmigung)") Then
               Exit While
            ElseIf Zeile.Contains("Data not found (Genehmigung)") Then
               Exit While
            ElseIf Zeile.Contains("PDF File not exists") Then
               Exit While
            ElseIf Zeile.Contains("Customerfile not exists (Historie)") Then
               Exit While
            ElseIf Zeile.Contains("Data not found (Historie)") Then
               Exit While
            ElseIf Zeile.Contains("PDF File not exists") Then
               Exit While
            ElseIf Zeile.Contains("File not exists") Then
               Exit While
            End If

            CheckResult = String.Empty
         End While
      End Using
   End Sub

End Class
