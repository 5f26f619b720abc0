' One XML-serializable record with MittelID as an attribute and two child elements, filled from a
' DataRow.
Imports System.Xml
Imports System.Xml.Serialization
Imports Atlas.Extensions
Imports Atlas.Functions

Namespace Api.KeyFiles
	Public NotInheritable Class Behandlungsliste

		<XmlAttribute("MittelID")>
		Public Property MittelID As Integer = 0
		<XmlElement("MittelBezeichnung")>
		Public Property MittelBezeichnung As String = String.Empty
		<XmlElement("PDFLink")>
		Public Property PDFLink As String = String.Empty

		Public Sub New()

		End Sub

		Protected Friend Sub New(ByVal Row As DataRow)
			' A Nothing row leaves the defaults of 0 and empty strings.
			If Row Is Nothing Then Exit Sub

			Me.MittelID = Row.GetValue("MittelID", Me.MittelID)
			Me.MittelBezeichnung = Row.GetValue("MittelBezeichnung", Me.MittelBezeichnung)
			' PDFLink is read from the column named Behandlungsliste, not PDFLink.
			Me.PDFLink = Row.GetValue("Behandlungsliste", Me.PDFLink)
		End Sub

	End Class

End Namespace
