Namespace ThebeExport

	''' <summary>What LLPrint does with a report.</summary>
	Public Enum PrintAction
		PrintPreview
		PrintCopy
		PrintCopyCollection
		ExportPDFFile
		ExportTIFFile
		OpenProjectInDesigner
	End Enum

	''' <summary>A text above or below a list.</summary>
	Public NotInheritable Class TextItem
		Public Property Text As String = String.Empty
		Public Overrides Function ToString() As String
			Return Text
		End Function
	End Class

End Namespace
