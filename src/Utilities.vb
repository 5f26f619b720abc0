' DataTableToCsv builds a whole semicolon-separated, fully quoted CSV text in memory and then
' writes it to the target file as UTF-8. MatchSizeToRessolution picks a form size from a fixed
' table by the primary screen's width.
Imports System.IO
Imports System.Text
Imports Atlas.Extensions.Extensions_Decimal
Imports Atlas.Extensions.Extensions_DataRow
Imports Atlas.Extensions.Extensions_FileInfo

Module Utilities

	''' <summary>Konvertiert eine DataTable in eine CSV Datei.</summary>
	''' <param name="Data">Quelltabelle</param>
	''' <param name="ExportFile">Zieldatei</param>
	Public Function DataTableToCsv(ByVal Data As DataTable, ByVal ExportFile As FileInfo) As Boolean
		' Returns False without touching any file when the table has no rows or no columns, or
		' there is no target file.
		If Data Is Nothing OrElse Data.Rows.Count = 0 Or Data.Columns.Count = 0 Then
			Return False
		ElseIf ExportFile Is Nothing Then
			Return False
		End If

		ExportFile.CreateDirectory

		Dim Export As New StringBuilder
		Dim Column As New StringBuilder

		'add header row
		For Each dc As DataColumn In Data.Columns
			' Every header name is quoted and followed by a semicolon, so each line ends with a
			' trailing separator: columns Id and Name give "Id";"Name";.
			Column.Append("""" & dc.ColumnName & """;")
		Next
		Export.AppendLine(Column.ToString)
		Column.Clear()

		For Each dr As DataRow In Data.Rows
			Dim SubString As String = String.Empty
			For Each dc As DataColumn In Data.Columns
				Select Case dc.DataType
					' Semicolons inside text are replaced by commas and double quotes are doubled
					' before the value is quoted.
					Case GetType(String) : SubString &= """" & dr.GetValue(dc.ColumnName, String.Empty).Replace(";", ",").Replace("""", """""") & """;"
					Case GetType(Byte()) : SubString &= """" & dr.GetValue(dc.ColumnName, CByte(0)) & """;"
					Case GetType(Byte) : SubString &= """" & dr.GetValue(dc.ColumnName, CByte(0)) & """;"
					Case GetType(SByte) : SubString &= """" & dr.GetValue(dc.ColumnName, CSByte(0)) & """;"
					Case GetType(Int16) : SubString &= """" & dr.GetValue(dc.ColumnName, CShort(0)) & """;"
					Case GetType(UInt16) : SubString &= """" & dr.GetValue(dc.ColumnName, CUShort(0)) & """;"
					Case GetType(Int32) : SubString &= """" & dr.GetValue(dc.ColumnName, CInt(0)) & """;"
					Case GetType(UInt32) : SubString &= """" & dr.GetValue(dc.ColumnName, CUInt(0)) & """;"
					Case GetType(Int64) : SubString &= """" & dr.GetValue(dc.ColumnName, CLng(0)) & """;"
					Case GetType(UInt64) : SubString &= """" & dr.GetValue(dc.ColumnName, CULng(0)) & """;"
					Case GetType(Single) : SubString &= """" & dr.GetValue(dc.ColumnName, CSng(0)) & """;"
					Case GetType(Double) : SubString &= """" & dr.GetValue(dc.ColumnName, CDbl(0)) & """;"
					Case GetType(Decimal) : SubString &= """" & dr.GetValue(dc.ColumnName, CDec(0)) & """;"
					' Values joined with & are turned to text with the current culture, so a
					' Double 1.5 may come out as 1,5 and dates appear in the local format.
					Case GetType(Date) : SubString &= """" & dr.GetValue(dc.ColumnName, Atlas.Common.DefaultValues.DateTime.Sinatra) & """;"
					Case GetType(Boolean) : SubString &= """" & dr.GetValue(dc.ColumnName, False) & """;"
					' Any other type (Guid, Char, ...) is written as its text, like a string.
					Case Else : SubString &= """" & Convert.ToString(dr(dc)).Replace(";", ",").Replace("""", """""") & """;"
				End Select
				' Line breaks are stripped from the row so far after each column, CRLF first and
				' then lone LF, so a multi-line value stays on one CSV line; a lone CR is kept.
				SubString = SubString.Replace(vbCrLf, String.Empty)
				SubString = SubString.Replace(vbLf, String.Empty)
			Next
			SubString &= vbCrLf
			Export.Append(SubString)
			Column.Clear()
		Next
		With ExportFile
			If .Exists Then .Delete()
		End With

		' UTF-8 here writes a byte order mark; WriteLine adds one more line break after the last
		' row's CRLF, so the file ends with an empty line.
		Using SR As New StreamWriter(ExportFile.FullName, False, Encoding.UTF8)
			SR.WriteLine(Export.ToString)
		End Using

		Return True
	End Function

	''' <summary>Passt die Formulargröße an die Bildschirmauflösung an.</summary>
	Public Function MatchSizeToRessolution() As Size
		Dim XSizes As New List(Of XSize)
		With XSizes
			.Add(New XSize(New Size(1024, 700), New Size(800, 600)))
			' Each later entry is built from its screen size and the entry added just before it
			' (.Last); only the first gets an explicit 800x600 form size.
			.Add(New XSize(New Size(1280, 800), .Last))
			.Add(New XSize(New Size(1440, 900), .Last))
			.Add(New XSize(New Size(1680, 1000), .Last))
			.Add(New XSize(New Size(1920, 1000), .Last))
			.Add(New XSize(New Size(2560, 1200), .Last))
			.Add(New XSize(New Size(3440, 1200), .Last))
			.Add(New XSize(New Size(3840, 1900), .Last))
			.Add(New XSize(New Size(4096, 2000), .Last))
		End With

		' Matches on width alone and only exactly: a 1920-wide screen picks the 1920 entry
		' whatever its height, while 1366 matches nothing and falls back to the first entry.
		Dim XS As XSize = XSizes.FirstOrDefault(Function(f) f.ScreenSize.Width = Screen.PrimaryScreen.Bounds.Width)
		If XS Is Nothing Then
			Return XSizes.First.FormSize
		Else
			Return XS.FormSize
		End If
	End Function
End Module
