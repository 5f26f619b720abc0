' Constants for report export: the Reports folder, list and label file extensions without a
' leading dot, and the default German titles printed on reports.
Namespace ThebeExport
	Public Structure Settings
		Public Const Directory As String = "Reports"
	End Structure

	''' <summary>
	''' None is 0, so an unset ReportMode is None, not Export.
	''' </summary>
	Public Enum ReportMode
		None
		Export
	End Enum

	Public Structure Extensions
		Public Const List As String = "lst"
		Public Const Label As String = "lbl"
	End Structure

	Public Structure DefaultText
		Public Const CenterText As String = "Pflanzenbau-Verein Musterstadt"

		Public Const Mittel As String = "Pflanzenschutzmittelübersicht"
		Public Const Anwendungsbestimmungen As String = "Anwendungsbestimmungen"
		Public Const Resistenzgruppen As String = "Resistenzen"
		Public Const Schutzausruestung As String = "Persönliche Schutzausrüstung"
		Public Const Wiederbetretungsfristen As String = "Wiederbetretungsfristen"
	End Structure
End Namespace
