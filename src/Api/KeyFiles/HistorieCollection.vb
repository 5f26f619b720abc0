' Maps every DataTable row to a Historie and serializes the list with XmlSerializer, writing it
' either to a file, replacing any existing one, or to a MemoryStream returned to the caller.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Atlas.Extensions
Imports Atlas.Functions

Namespace Api.KeyFiles

	Public Structure HistorieCollection

		Public Shared Sub Serialize(ByVal Data As DataTable, ByVal OutputFile As FileInfo)
			Dim Items As List(Of Historie)

			Dim Serializer As XmlSerializer

			' A missing file shows an error box; nothing is written and no exception is raised.
			If OutputFile Is Nothing Then
				MessageBox.Show("OutputFile wurde nicht initialisiert.", Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
			Else
				With OutputFile
					.CreateDirectory
					.TryDelete
				End With

				Items = New List(Of Historie)

				For Each DataRow In Data.Rows.Cast(Of DataRow)
					Items.Add(New Historie(DataRow))
				Next

				Serializer = New XmlSerializer(GetType(List(Of Historie)))

				Using Stream = New FileStream(OutputFile.FullName, FileMode.Create)
					Serializer.Serialize(Stream, Items)
				End Using
			End If
		End Sub

		Public Shared Function Serialize(ByVal Data As DataTable) As MemoryStream
			Dim Items As New List(Of Historie)

			For Each DataRow In Data.Rows.Cast(Of DataRow)
				Items.Add(New Historie(DataRow))
			Next

			Dim Serializer As New XmlSerializer(GetType(List(Of Historie)))
			Dim Stream As New MemoryStream

			Serializer.Serialize(Stream, Items)
			' The stream is rewound so the caller can read it from the start, and the caller must
			' dispose it.
			Stream.Position = 0

			Return Stream
		End Function

	End Structure

End Namespace
