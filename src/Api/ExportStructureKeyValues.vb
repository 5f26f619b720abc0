' Fixed names and mode values for the data export: the export mode enum, the data set name and the
' XML file it is saved as, the key files, and the CSV file names for each table.
Namespace Api
	Public Enum ExportMode
		''' <summary>
		''' Server is pinned to 1 and the rest count on from it, so Website is 3 and CustomerServer
		''' 4; the obsolete members keep their slots so these numbers hold, and Obsolete with True
		''' makes any use of them a compile error.
		''' </summary>
		Server = 1
		''' <summary>Nicht mehr verwendet.</summary>
		<Obsolete("Nicht mehr verwendet.", True)>
		Local
		Website
		CustomerServer
		''' <summary>Nicht mehr verwendet.</summary>
		<Obsolete("Nicht mehr verwendet.", True)>
		EMail
		''' <summary>Nicht mehr verwendet.</summary>
		<Obsolete("Nicht mehr verwendet.", True)>
		CustomerWebsite
	End Enum

	Namespace ExportStructure

		Public Structure Files
			Public Const DataSetName As String = "DS_Quartierverwaltung"
			Public Const ExportFileName As String = DataSetName & ".xml"

			Public Const KeyFile As String = "KeyTable.xml"
			Public Const KeyFile_Genehmigungen As String = "KeyFile_Genehmigungen.xml"
			Public Const KeyFile_Historie As String = "KeyFile_Historie.xml"
			Public Const KeyFile_Behandlungslisten As String = "KeyFile_Behandlungslisten.xml"

		End Structure

		Public Structure FileExtensions
			Public Const CSV As String = "csv"
			Public Const Xml As String = "xml"
		End Structure

		Public Structure ExcelFiles
			Public Const Duenger As String = "Duenger.csv"
			Public Const Betriebe As String = "Betriebe.csv"
			Public Const Genehmigungen As String = "Genehmigungen.csv"
			Public Const Mittel As String = "Mittel.csv"
			Public Const Kennzeichnungen As String = "Kennzeichnungen.csv"
			Public Const Schutzausruestung As String = "Schutzausruestung.csv"
			Public Const Resistenzgruppen As String = "Resistenzgruppen.csv"
			Public Const Fristen As String = "Fristen.csv"
			Public Const Wirkstoffauflagen As String = "Wirkstoffauflagen.csv"
			Public Const Wirkstoffe As String = "Wirkstoffe.csv"
		End Structure
	End Namespace
End Namespace
