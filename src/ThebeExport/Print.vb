' Runs one ListLabel job over the given data. LLPrint rejects missing data and loads the report
' project file, then dispatches on PrintAction. The PDF and TIFF branches ask for a target file
' when none is given and can reveal the result in Explorer. The other branches open the designer,
' show a preview, or print. The engine is disposed when the Using block ends, on every path.
Imports System.IO
Imports Atlas
Imports Atlas.Dialog
Imports Atlas.Extensions
Imports combit.ListLabel23

Namespace ThebeExport

    Public Module Print

        ''' <summary>
        ''' Used only as the starting folder that the save dialog suggests when no export file is
        ''' passed in.
        ''' </summary>
        Private ReadOnly Property DefaultExportDirectory As DirectoryInfo
            Get
                Return New DirectoryInfo(Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
            End Get
        End Property

        ''' <summary>
        ''' ExportFile and ShowFile are used only by the export actions, and LlProject only by the
        ''' designer and print actions.
        ''' </summary>
        Public Sub LLPrint(ByVal PrintAction As PrintAction, ByVal ReportFile As FileInfo, ByVal Data As Object, ByVal ExportFile As FileInfo, ByVal ShowFile As Boolean, ByVal LlProject As LlProject)

            ' Missing data throws, but a missing report file only shows a message and returns, so
            ' the caller cannot tell that nothing was done.
            If Data Is Nothing Then
                Throw New Exception("Data wurde nicht initialisiert.")
            End If

            ' AutoShowSelectFile is False so the engine does not ask for a project file and uses
            ' the one set below.
            Using ll As New ListLabel With {.LicensingInfo = "<LICENSING_INFO>", .DataSource = Data, .AutoShowSelectFile = False}
                If ReportFile IsNot Nothing AndAlso ReportFile.Exists Then
                    ll.AutoProjectFile = ReportFile.FullName
                Else
                    MessageBox.Show($"Der Bericht {If(ReportFile Is Nothing, String.Empty, ReportFile.FullName)} ist nicht vorhanden.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If

                With ll.Core
                    .LlSetOption(CType(102, LlOption), 1)
                    .LlSetOption(CType(217, LlOption), 1)
                End With

                Dim ExportFileInfo As FileInfo = Nothing
                ' Never assigned, so the suggested export name is just the extension in the
                ' Desktop folder, and the print calls receive an empty name.
                Dim ExportFileName As String = String.Empty

                Select Case PrintAction

                    Case PrintAction.ExportPDFFile
                        If ExportFile Is Nothing Then
                            ExportFileInfo = Dialog.Save.File("Bitte wählen Sie einen Ordner zum Speichern aus.", FileTypeValue.PDF_File, Path.Combine(DefaultExportDirectory.FullName, ExportFileName & FileTypeCollection.GetByValue(FileTypeValue.PDF_File).Extension))
                            ' A cancelled dialog ends the call without exporting anything.
                            If ExportFileInfo Is Nothing Then Exit Sub
                            ExportFile = New FileInfo(ExportFileInfo.FullName)
                        End If

                        ExportFile.CreateDirectory()

                        ' ShowResult is False so the engine does not open the result itself, and
                        ' revealing the file is left to ShowFile.
                        Dim Export As New ExportConfiguration(LlExportTarget.Pdf, ExportFile.FullName, ll.AutoProjectFile) With {.ShowResult = False}
                        ll.Export(Export)

                        If ShowFile Then
                            ' /select opens a new Explorer window with the exported file
                            ' highlighted, and the Using only releases the process handle without
                            ' waiting for Explorer.
                            Dim Start As New ProcessStartInfo With {.Arguments = $"/e,/select,{ExportFile.FullName}", .FileName = "explorer.exe"}
                            Using Process.Start(Start)
                            End Using
                        End If

                    ' Mirrors the PDF branch, differing only in the file type offered by the
                    ' dialog and the export target.
                    Case PrintAction.ExportTIFFile
                        If ExportFile Is Nothing Then
                            ExportFileInfo = Dialog.Save.File("Bitte wählen Sie einen Ordner zum Speichern aus.", FileTypeValue.TIF_File, Path.Combine(DefaultExportDirectory.FullName, ExportFileName & FileTypeCollection.GetByValue(FileTypeValue.TIF_File).Extension))
                            If ExportFileInfo Is Nothing Then Exit Sub
                            ExportFile = New FileInfo(ExportFileInfo.FullName)
                        End If

                        ExportFile.CreateDirectory()

                        Dim Export As New ExportConfiguration(LlExportTarget.Tiff, ExportFile.FullName, ll.AutoProjectFile) With {.ShowResult = False}
                        ll.Export(Export)

                        If ShowFile Then
                            Dim Start As New ProcessStartInfo With {.Arguments = $"/e,/select,{ExportFile.FullName}", .FileName = "explorer.exe"}
                            Using Process.Start(Start)
                            End Using
                        End If

                    Case PrintAction.OpenProjectInDesigner
                        ll.Design(LlProject)

                    Case PrintAction.PrintPreview
                        ' The three print calls differ only in print mode and the Boolean before
                        ' the last argument, which only PrintCopyCollection sets to True.
                        ll.Print(LlProject, ll.AutoProjectFile, ll.AutoShowSelectFile, LlPrintMode.Preview, LlBoxType.NormalMeter, ExportFileName, False, String.Empty)

                    Case PrintAction.PrintCopy
                        ll.Print(LlProject, ll.AutoProjectFile, ll.AutoShowSelectFile, LlPrintMode.Normal, LlBoxType.NormalMeter, ExportFileName, False, String.Empty)

                    Case PrintAction.PrintCopyCollection
                        ll.Print(LlProject, ll.AutoProjectFile, ll.AutoShowSelectFile, LlPrintMode.Normal, LlBoxType.NormalMeter, ExportFileName, True, String.Empty)

                    Case Else
                        ' Any PrintAction not listed above only shows an error, and nothing is
                        ' exported or printed.
                        MessageBox.Show("Ungültige Druckaktion.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)

                End Select
            End Using
        End Sub

    End Module

End Namespace
