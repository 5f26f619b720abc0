' Exports lists of substance records to an xlsx file in a folder on the desktop named after the
' product, then hands that file to Show. Both ToXlsx overloads take the same path: build the file
' name, create the folder, write a header row and one row per item with NPOI, give every cell one
' Calibri 11 style, optionally auto-size the columns, write and close the workbook, and show the
' file. They differ only in their columns. Each returns the item count, or 0 for a null or empty
' list.
Imports Atlas.Extensions
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel

Module WirkstoffItem_Extensions

	<Runtime.CompilerServices.Extension>
	Public Function ToXlsx(value As List(Of WirkstoffItem), Optional AutoSizeColumns As Boolean = True) As Integer
		' Nothing converts to 0 for an Integer return, so a null or empty list writes no file and
		' returns 0.
		If value Is Nothing OrElse Not value.Any Then Return Nothing

		Dim Folder As New IO.DirectoryInfo(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), Application.ProductName))
		' Empty parts are filtered out before joining with underscores; with product "App" an
		' export at 14:05:09 is named App_CAS Nummern_yyyy-MM-dd_14.05.09 plus the Excel
		' extension, so exports in different seconds get different names.
		Dim FileName As String = String.Join("_", {Application.ProductName, "CAS Nummern", $"{DateTime.Now.ToString("yyyy-MM-dd_HH.mm.ss")}{Global.Atlas.Dialog.FileTypeCollection.GetByValue(Global.Atlas.Dialog.FileTypeValue.Excel).Extension}"}.WhereNotIsNullOrEmpty)
		Dim ExportFile As New IO.FileInfo(IO.Path.Combine(Folder.FullName, FileName))
		' This must run before the FileStream opens, because FileStream does not create missing
		' directories; Create does nothing if the folder already exists.
		Folder.Create()

#Region "Excel Workbook erstellen und Daten einfügen"

		' FileMode.Create replaces an existing file of that name. The product folder on the
		' desktop is created above.
		Using mstWorkbookStream As New IO.FileStream(ExportFile.FullName, IO.FileMode.Create, IO.FileAccess.Write)

			' The whole workbook is built in memory and is only written to the stream at the end.
			Dim mstWorkBook As New XSSFWorkbook(NPOI.XSSF.UserModel.XSSFWorkbookType.XLSX)

			Dim mstWorkBookHeader As IRow
			Dim mstWorkBookHeaderCellList As List(Of ICell)
			Dim mstWorkBookRows As IEnumerable(Of IRow)
			' One font and one style object are shared by every cell instead of creating a style
			' per cell.
			Dim mstFont As IFont = mstWorkBook.CreateFont
			mstFont.FontName = "Calibri"
			mstFont.FontHeightInPoints = 11

			Dim mstFontStyle As ICellStyle = mstWorkBook.CreateCellStyle
			mstFontStyle.SetFont(mstFont)

			Dim mstWorkBookSheet As ISheet = mstWorkBook.CreateSheet("Tabelle1")

			#Region "Header erstellen"
			' Row 0 holds the headers and data rows start at 1; the column indices here must match
			' the ones used per item below.
			mstWorkBookHeader = mstWorkBookSheet.CreateRow(0)
			With mstWorkBookHeader
				.CreateCell(0, NPOI.SS.UserModel.CellType.String).SetCellValue("Wirkstoff")
				.CreateCell(1, NPOI.SS.UserModel.CellType.String).SetCellValue("Wirkstoff (EN)")
				.CreateCell(2, NPOI.SS.UserModel.CellType.String).SetCellValue("WirkstoffNr")
				.CreateCell(3, NPOI.SS.UserModel.CellType.String).SetCellValue("Einheit")
				.CreateCell(4, NPOI.SS.UserModel.CellType.String).SetCellValue("Bemerkung")
				.CreateCell(5, NPOI.SS.UserModel.CellType.String).SetCellValue("CAS-Nummer")

			End With

			' Liste der Zellen auslesen und Range formatieren
			mstWorkBookHeaderCellList = mstWorkBookSheet.GetSheetColumns.ToList
			' The cells collected here also drive the auto-size loop, one column per header cell.
			For Each Cell In mstWorkBookHeaderCellList
				Cell.CellStyle = mstFontStyle
			Next
			#End Region

			#Region "Werte einfügen"

			With Value
				For Each item In Value

					' Adding one places each item below the header, so the first item goes to row
					' 1 and the third to row 3.
					Dim i As Integer = value.IndexOf(item) + 1
					Dim mstWorkBookConfig As IRow
					'Create Rows
					mstWorkBookSheet.CreateRow(i)
					' The row is read back from the sheet right after CreateRow, so this is the
					' row just added.
					mstWorkBookConfig = mstWorkBookSheet.GetRow(i)

					'Create Cells
					With mstWorkBookConfig
						'Create Cells and Fill Value
						.CreateCell(0, NPOI.SS.UserModel.CellType.String).SetCellValue(item.Wirkstoff)
						.CreateCell(1, NPOI.SS.UserModel.CellType.String).SetCellValue(item.WirkstoffEN)
						' Columns 0 to 5 line up with the header texts written in row 0.
						.CreateCell(2, NPOI.SS.UserModel.CellType.String).SetCellValue(item.WirkstoffNr)
						.CreateCell(3, NPOI.SS.UserModel.CellType.String).SetCellValue(item.Einheit)
						.CreateCell(4, NPOI.SS.UserModel.CellType.String).SetCellValue(item.Bemerkung)
						.CreateCell(5, NPOI.SS.UserModel.CellType.String).SetCellValue(item.CASNumber)

					End With
				Next
			End With
			#End Region

			mstWorkBookRows = mstWorkBookSheet.GetSheetRows

			' Every cell in every row, header included, gets the shared Calibri 11 style.
			For Each mstNpoiRow As IRow In mstWorkBookRows
				For Each ColumnCell As ICell In mstNpoiRow.Cells
					ColumnCell.CellStyle = mstFontStyle

				Next
			Next

			' AutoSizeColumn measures the text already in the column, so it runs after all values
			' and the font are set; when this is off, the default widths stay.
			If AutoSizeColumns Then
				For Each Cell As ICell In mstWorkBookHeaderCellList
					Dim ColumnIndex As Integer = mstWorkBookHeaderCellList.IndexOf(Cell)
					mstWorkBookSheet.AutoSizeColumn(Cell.ColumnIndex)
				Next
			End If

			' Writing and closing happen inside the Using block, while the FileStream is still
			' open.
			mstWorkBook.Write(mstWorkbookStream, False)
			mstWorkBook.Close()

		End Using
#End Region

#Region "Öffnen"
		' Show runs only after the Using block has closed the stream, so the file is complete on
		' disk by then.
		ExportFile.Show(False)
#End Region

		' One data row was written per list item.
		Return value.Count
	End Function

	<Runtime.CompilerServices.Extension>
	Public Function ToXlsx(value As List(Of WirkstoffCasMatch), Optional AutoSizeColumns As Boolean = True) As Integer

		' Same guard as the other overload: a null or empty list yields 0 and no file.
		If value Is Nothing OrElse Not value.Any Then Return Nothing

		Dim Folder As New IO.DirectoryInfo(IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), Application.ProductName))
		' Same name pattern as the WirkstoffItem export, so both exports land in the same folder
		' with the same prefix.
		Dim FileName As String = String.Join("_", {Application.ProductName, "CAS Nummern", $"{DateTime.Now.ToString("yyyy-MM-dd_HH.mm.ss")}{Global.Atlas.Dialog.FileTypeCollection.GetByValue(Global.Atlas.Dialog.FileTypeValue.Excel).Extension}"}.WhereNotIsNullOrEmpty)
		Dim ExportFile As New IO.FileInfo(IO.Path.Combine(Folder.FullName, FileName))
		Folder.Create()

#Region "Excel Workbook erstellen und Daten einfügen"

		Using mstWorkbookStream As New IO.FileStream(ExportFile.FullName, IO.FileMode.Create, IO.FileAccess.Write)

			Dim mstWorkBook As New XSSFWorkbook(NPOI.XSSF.UserModel.XSSFWorkbookType.XLSX)

			Dim mstWorkBookHeader As IRow
			Dim mstWorkBookHeaderCellList As List(Of ICell)
			Dim mstWorkBookRows As IEnumerable(Of IRow)
			Dim mstFont As IFont = mstWorkBook.CreateFont
			mstFont.FontName = "Calibri"
			mstFont.FontHeightInPoints = 11

			Dim mstFontStyle As ICellStyle = mstWorkBook.CreateCellStyle
			mstFontStyle.SetFont(mstFont)

			Dim mstWorkBookSheet As ISheet = mstWorkBook.CreateSheet("Tabelle1")

			#Region "Header erstellen"
			mstWorkBookHeader = mstWorkBookSheet.CreateRow(0)
			With mstWorkBookHeader
				.CreateCell(0, NPOI.SS.UserModel.CellType.String).SetCellValue("Wirkstoff")
				.CreateCell(1, NPOI.SS.UserModel.CellType.String).SetCellValue("Wirkstoff (EN)")
				' The column order differs from the other overload: the CAS number sits in column
				' 2, followed by the full API name, its first comma-separated part and the result
				' count.
				.CreateCell(2, NPOI.SS.UserModel.CellType.String).SetCellValue("CAS-Nummer")
				.CreateCell(3, NPOI.SS.UserModel.CellType.String).SetCellValue("Bezeichnung Api (Voll)")
				.CreateCell(4, NPOI.SS.UserModel.CellType.String).SetCellValue("Bezeichnung Api")
				.CreateCell(5, NPOI.SS.UserModel.CellType.String).SetCellValue("Einträge")
			End With

			' Liste der Zellen auslesen und Range formatieren
			mstWorkBookHeaderCellList = mstWorkBookSheet.GetSheetColumns.ToList
			For Each Cell In mstWorkBookHeaderCellList
				Cell.CellStyle = mstFontStyle
			Next
			#End Region

			#Region "Werte einfügen"

			With Value
				For Each item In Value

					Dim i As Integer = value.IndexOf(item) + 1
					Dim mstWorkBookConfig As IRow
					'Create Rows
					mstWorkBookSheet.CreateRow(i)
					mstWorkBookConfig = mstWorkBookSheet.GetRow(i)

					'Create Cells
					With mstWorkBookConfig
						'Create Cells and Fill Value
						.CreateCell(0, NPOI.SS.UserModel.CellType.String).SetCellValue(item.Wirkstoff)
						.CreateCell(1, NPOI.SS.UserModel.CellType.String).SetCellValue(item.WirkstoffEN)
						.CreateCell(2, NPOI.SS.UserModel.CellType.String).SetCellValue(item.CASNumber)
						.CreateCell(3, NPOI.SS.UserModel.CellType.String).SetCellValue(item.NameApi)
						' This is the text before the first comma of NameApi, or empty when
						' NameApi is empty.
						.CreateCell(4, NPOI.SS.UserModel.CellType.String).SetCellValue(item.NameApiFirstPart)
						' Results is written as a numeric cell, the only non-text column in either
						' export.
						.CreateCell(5, NPOI.SS.UserModel.CellType.Numeric).SetCellValue(item.Results)
					End With
				Next
			End With
			#End Region

			mstWorkBookRows = mstWorkBookSheet.GetSheetRows

			For Each mstNpoiRow As IRow In mstWorkBookRows
				For Each ColumnCell As ICell In mstNpoiRow.Cells
					ColumnCell.CellStyle = mstFontStyle

				Next
			Next

			' Auto-sizing runs last, after the shared style has been applied to all rows.
			If AutoSizeColumns Then
				For Each Cell As ICell In mstWorkBookHeaderCellList
					Dim ColumnIndex As Integer = mstWorkBookHeaderCellList.IndexOf(Cell)
					mstWorkBookSheet.AutoSizeColumn(Cell.ColumnIndex)
				Next
			End If

			mstWorkBook.Write(mstWorkbookStream, False)
			mstWorkBook.Close()

		End Using
#End Region

#Region "Öffnen"
		' The stream is already closed here, so Show gets the finished file.
		ExportFile.Show(False)
#End Region

		Return value.Count
	End Function

End Module
