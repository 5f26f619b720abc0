' XML-serializable record with GenehmigungID as an attribute and four child elements; the DataRow
' constructor copies each property from the column of the same name.
Imports System.Xml
Imports System.Xml.Serialization
Imports Atlas.Extensions
Imports Atlas.Functions

Namespace Api.KeyFiles
	Public NotInheritable Class Genehmigung

		<XmlAttribute("GenehmigungID")>
		Public Property GenehmigungID As Integer = 0
		<XmlElement("KundeID")>
		Public Property KundeID As Integer = 0
		<XmlElement("Betrieb")>
		Public Property Betrieb As String = String.Empty
		<XmlElement("ApiKey")>
		Public Property ApiKey As String = String.Empty
		<XmlElement("PDFLink")>
		Public Property PDFLink As String = String.Empty

		Public Sub New()

		End Sub

		Protected Friend Sub New(ByVal Row As DataRow)
			' For a Nothing row every property keeps its default, 0 for the IDs and empty strings
			' for the text fields.
			If Row Is Nothing Then Exit Sub

			Me.GenehmigungID = Row.GetValue("GenehmigungID", Me.GenehmigungID)
			Me.KundeID = Row.GetValue("KundeID", Me.KundeID)
			Me.Betrieb = Row.GetValue("Betrieb", Me.Betrieb)
			Me.ApiKey = Row.GetValue("ApiKey", Me.ApiKey)
			Me.PDFLink = Row.GetValue("PDFLink", Me.PDFLink)
		End Sub

	End Class

End Namespace
