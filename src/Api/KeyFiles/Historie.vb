' XML-serializable record in which HistorieID becomes an attribute and the other six properties
' become child elements, while the DataRow constructor copies each one from the column of the same
' name.
Imports System.Xml
Imports System.Xml.Serialization
Imports Atlas.Extensions
Imports Atlas.Functions

Namespace Api.KeyFiles
	Public NotInheritable Class Historie

		<XmlAttribute("HistorieID")>
		Public Property HistorieID As Integer = 0
		<XmlElement("HistorieKategorieID")>
		Public Property HistorieKategorieID As Integer = 0
		<XmlElement("HistorieKategorie")>
		Public Property HistorieKategorie As String = String.Empty
		<XmlElement("DatumUhrzeit")>
		Public Property DatumUhrzeit As Date
		<XmlElement("Version")>
		Public Property Version As String = String.Empty
		<XmlElement("Beschreibung")>
		Public Property Beschreibung As String = String.Empty
		<XmlElement("AnhangLink")>
		Public Property AnhangLink As String = String.Empty

		Public Sub New()

		End Sub

		Protected Friend Sub New(ByVal Row As DataRow)
			' A Nothing row leaves every property at its default.
			If Row Is Nothing Then Exit Sub

			Me.HistorieID = Row.GetValue("HistorieID", Me.HistorieID)
			Me.HistorieKategorieID = Row.GetValue("HistorieKategorieID", Me.HistorieKategorieID)
			Me.HistorieKategorie = Row.GetValue("HistorieKategorie", Me.HistorieKategorie)
			Me.DatumUhrzeit = Row.GetValue("DatumUhrzeit", Me.DatumUhrzeit)
			Me.Version = Row.GetValue("Version", Me.Version)
			Me.Beschreibung = Row.GetValue("Beschreibung", Me.Beschreibung)
			Me.AnhangLink = Row.GetValue("AnhangLink", Me.AnhangLink)
		End Sub

	End Class

End Namespace
