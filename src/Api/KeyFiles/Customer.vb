' XML-serializable record holding ApiKey as an attribute and KundeID and Betrieb as child
' elements, with a parameterless constructor for XmlSerializer and one that copies the same-named
' DataRow columns.
Imports System.Xml
Imports System.Xml.Serialization
Imports Atlas.Extensions
Imports Atlas.Functions

Namespace Api.KeyFiles
	Public NotInheritable Class Customer

		<XmlAttribute("ApiKey")>
		Public Property ApiKey As String = String.Empty
		<XmlElement("KundeID")>
		Public Property KundeID As Integer = 0
		<XmlElement("Betrieb")>
		Public Property Betrieb As String = String.Empty

		Public Sub New()

		End Sub

		Protected Friend Sub New(ByVal Row As DataRow)
			If Row Is Nothing Then Exit Sub

			Me.ApiKey = Row.GetValue("ApiKey", Me.ApiKey)
			Me.KundeID = Row.GetValue("KundeID", Me.KundeID)
			Me.Betrieb = Row.GetValue("Betrieb", Me.Betrieb)
		End Sub

	End Class

End Namespace
