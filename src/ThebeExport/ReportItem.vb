' ReportItem describes one report project file in the Reports folder of the working directory,
' with its mode, position and a dated PDF export path on the Desktop. ReportCollection is a
' read-only list of these items for one mode. Only Export currently yields items: the five names
' from Files. The shared getters rebuild that list on every read and pick one entry by file name.
Imports System.IO
Imports Atlas
Imports Atlas.Extensions

Namespace ThebeExport

    ''' <summary>
    ''' Item mit den benötigten Daten zu einem Listenbericht.
    ''' </summary>
    Public NotInheritable Class ReportItem

        ''' <summary>
        ''' Stays -1 until ListItems gives the item its zero-based position in the list.
        ''' </summary>
        Public Property Index As Integer = -1

        Private Property FieldFile As String = String.Empty
        Public ReadOnly Property File As FileInfo
            Get
                ' Built anew on each read from Environment.CurrentDirectory, so a change of
                ' working directory changes where reports are looked for.
                Return New FileInfo(Path.Combine(Environment.CurrentDirectory, "Reports", FieldFile))
            End Get
        End Property

        Private Property FieldReportMode As ReportMode = ReportMode.None
        Public ReadOnly Property ReportMode As ReportMode
            Get
                Return FieldReportMode
            End Get
        End Property

        Public ReadOnly Property ExportFile As FileInfo
            Get
                ' Every report shares one Desktop folder. For example, MittelGesamt.lst becomes
                ' Thebe\Export Mittel gesamt\MittelGesamt_ plus the current year plus .pdf.
                Dim Root As String() = {Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "Thebe", "Export Mittel gesamt", $"{File.NameWithoutExtension()}_{Date.Now.Year.ToString()}.pdf"}.WhereNotIsNullOrEmpty().ToArray()
                Return If(File Is Nothing, Nothing, New FileInfo(Path.Combine(Root)))
            End Get
        End Property

        ''' <summary>
        ''' The class is NotInheritable, so only code in this assembly can construct items.
        ''' </summary>
        Protected Friend Sub New(ByVal File As String, ByVal ReportMode As ReportMode)
            Me.FieldFile = File.ReplaceNothing()
            Me.FieldReportMode = ReportMode
        End Sub

    End Class

    Public NotInheritable Class ReportCollection
        Inherits ObjectModel.ReadOnlyCollection(Of ReportItem)

        ''' <summary>
        ''' Builds the items, then projects copies carrying their position, for example
        ''' Resistenzgruppen, added third, gets Index 2. The result is a lazy query, so each
        ''' enumeration creates new items.
        ''' </summary>
        Private Shared Function ListItems(ByVal ReportMode As ReportMode) As IEnumerable(Of ReportItem)
            Dim Items As New List(Of ReportItem)

            Select Case ReportMode

                Case Thebe.ThebeExport.ReportMode.Export
                    Items.Add(New ReportItem(Files.MittelGesamt, ThebeExport.ReportMode.Export))
                    Items.Add(New ReportItem(Files.Anwendungsbestimmungen, ThebeExport.ReportMode.Export))
                    Items.Add(New ReportItem(Files.Resistenzgruppen, ThebeExport.ReportMode.Export))
                    Items.Add(New ReportItem(Files.Schutzausruestung, ThebeExport.ReportMode.Export))
                    Items.Add(New ReportItem(Files.Wiederbetretungsfristen, ThebeExport.ReportMode.Export))

                Case Else
                    ' Any mode other than Export yields an empty list and so an empty collection.
                    Return Items

            End Select

            ' q.File.Name takes the bare file name back out of the full path so the copy resolves
            ' to the same file.
            Return Items.Select(Function(q) New ReportItem(q.File.Name, q.ReportMode) With {.Index = Items.IndexOf(q)})
        End Function

        Public Sub New(ByVal ReportMode As ReportMode)
            ' ToList materialises the lazy query once, so the items and their indexes stay fixed
            ' for this collection.
            MyBase.New(ListItems(ReportMode).ToList)
        End Sub

        Public Shared ReadOnly Property GetMittelGesamt As ReportItem
            Get
                ' Each getter rebuilds all five items to return one, and yields Nothing when no
                ' file name matches.
                Return ListItems(ReportMode.Export).FirstOrDefault(Function(f) f.File.Name.XEquals(Files.MittelGesamt))
            End Get
        End Property

        Public Shared ReadOnly Property GetAnwendungsbestimmungen As ReportItem
            Get
                Return ListItems(ReportMode.Export).FirstOrDefault(Function(f) f.File.Name.XEquals(Files.Anwendungsbestimmungen))
            End Get
        End Property

        Public Shared ReadOnly Property GetResistenzgruppen As ReportItem
            Get
                Return ListItems(ReportMode.Export).FirstOrDefault(Function(f) f.File.Name.XEquals(Files.Resistenzgruppen))
            End Get
        End Property

        Public Shared ReadOnly Property GetSchutzausruestung As ReportItem
            Get
                Return ListItems(ReportMode.Export).FirstOrDefault(Function(f) f.File.Name.XEquals(Files.Schutzausruestung))
            End Get
        End Property

        Public Shared ReadOnly Property GetWiederbetretungsfristen As ReportItem
            Get
                Return ListItems(ReportMode.Export).FirstOrDefault(Function(f) f.File.Name.XEquals(Files.Wiederbetretungsfristen))
            End Get
        End Property

    End Class

End Namespace
