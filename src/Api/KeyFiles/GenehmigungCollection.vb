' Builds a Genehmigung for each DataTable row and writes the resulting list as XML, either to a
' file or to a rewound MemoryStream. An empty table yields a root element with no items, and Data
' must not be Nothing.
Imports System.IO
Imports System.Windows.Forms
Imports System.Xml.Serialization
Imports Atlas.Extensions
Imports Atlas.Functions

Namespace Api.KeyFiles

	Public Structure GenehmigungCollection

		Public Shared Sub Serialize(ByVal Data As DataTable, ByVal OutputFile As FileInfo)
			Dim Items As List(Of Genehmigung)

			Dim Serializer As XmlSerializer

			' Without an output file the method reports the error in a message box and writes
			' nothing.
			If OutputFile Is Nothing Then
				MessageBox.Show("OutputFile wurde nicht initialisiert.", Atlas.GetMethodName, MessageBoxButtons.OK, MessageBoxIcon.Error)
			Else
				With OutputFile
					.CreateDirectory
					.TryDelete
				End With

				Items = New List(Of Genehmigung)

				For Each DataRow In Data.Rows.Cast(Of DataRow)
					Items.Add(New Genehmigung(DataRow))
				Next

				Serializer = New XmlSerializer(GetType(List(Of Genehmigung)))

				Using Stream = New FileStream(OutputFile.FullName, FileMode.Create)
					Serializer.Serialize(Stream, Items)
				End Using
			End If
		End Sub

		Public Shared Function Serialize(ByVal Data As DataTable) As MemoryStream
			Dim Items As New List(Of Genehmigung)

			For Each DataRow In Data.Rows.Cast(Of DataRow)
				Items.Add(New Genehmigung(DataRow))
			Next

			Dim Serializer As New XmlSerializer(GetType(List(Of Genehmigung)))
			Dim Stream As New MemoryStream

			Serializer.Serialize(Stream, Items)
			' Position 0 lets the caller read from the start.
			Stream.Position = 0

			Return Stream
		End Function

	End Structure

End Namespace
