' Turns every row of a DataTable into a Behandlungsliste and serializes the list with
' XmlSerializer, either to a file or to an in-memory stream. The structure holds no state; both
' methods are shared.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Atlas.Extensions
Imports Atlas.Functions

Namespace Api.KeyFiles

	Public Structure BehandlungslisteCollection

		Public Shared Sub Serialize(ByVal Data As DataTable, ByVal OutputFile As FileInfo)
			Dim Items As List(Of Behandlungsliste)

			Dim Serializer As XmlSerializer

			' A missing file only shows an error box and returns without writing.
			If OutputFile Is Nothing Then
				MessageBox.Show("OutputFile wurde nicht initialisiert.", Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
			Else
				With OutputFile
					.CreateDirectory
					.TryDelete
				End With

				Items = New List(Of Behandlungsliste)

				For Each DataRow In Data.Rows.Cast(Of DataRow)
					Items.Add(New Behandlungsliste(DataRow))
				Next

				Serializer = New XmlSerializer(GetType(List(Of Behandlungsliste)))

				Using Stream = New FileStream(OutputFile.FullName, FileMode.Create)
					Serializer.Serialize(Stream, Items)
				End Using
			End If
		End Sub

		Public Shared Function Serialize(ByVal Data As DataTable) As MemoryStream
			Dim Items As New List(Of Behandlungsliste)

			For Each DataRow In Data.Rows.Cast(Of DataRow)
				Items.Add(New Behandlungsliste(DataRow))
			Next

			Dim Serializer As New XmlSerializer(GetType(List(Of Behandlungsliste)))
			Dim Stream As New MemoryStream

			Serializer.Serialize(Stream, Items)
			' Rewinding lets the caller read the XML from the start; the caller owns the returned
			' stream.
			Stream.Position = 0

			Return Stream
		End Function

	End Structure

End Namespace
