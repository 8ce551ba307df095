' Runs one data request against the active workbook. It first checks that Excel is ready, then for
' a Normal action shows the selection dialog, records the chosen fields and builds _LastRequest;
' other action types replay the _LastRequest left by an earlier run. From the first identifier
' cell it counts the identifier list, places a block of field columns (Columns style) or field
' rows (Rows style) beside it, moves that block past occupied cells when asked, and writes the
' headings, formatting and borders. LoadData then receives the identifier count and the block's
' top-left cell. The function returns True only on that path, False on every early exit or
' exception, and the dialog is disposed on all of them.
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports AddinExpress.MSO
Imports System.Windows.Forms
Imports ZenvaNix.Common

Imports JALRARENZipData = JALRAREN.Data.Entities.ZipData

Partial Public Class AddinModule
	Inherits ADXAddinModule

#Region "Methods"
#Region "ZenvaNix Master Routine"
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'
	'   Master Routine. 
	'
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private Function Master(ByVal ActionType As ZenvaNixActionType, Optional ByVal ActionNumber As String = "", Optional ByVal SymbolList As String = "") As Boolean

		Dim SheetProtect As Integer = 0
		Dim ProtSheetCC As Boolean = False
		Dim ErrAction As Integer = 0
		Dim MacroRunNumberFirstTime As Integer = 0
		Dim SheetName As String
		Dim SheetNbr As String

		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'   get excel version and set the index max
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		Dim ExcelVersion As Object = CSng(ExcelApp.Version)
		Dim MaxRowIndex As Long
		Dim MaxColIndex As Long

		' Row and column limits of the two Excel grid sizes; version 12 (Excel 2007) brought the
		' larger one. The list scans below stop at these edges.
		If ExcelVersion >= 12 Then
			MaxRowIndex = 1048576
			MaxColIndex = 16384
		Else
			MaxRowIndex = 65536
			MaxColIndex = 256
		End If

		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		'   Declare Variables
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		Dim CDXS As New frmZenvaNix(ExcelApp, Common.DataFeeds, Common.FeedType, _LastRequest)
		' The dialog is created before the Try so the Finally block can dispose it on every exit,
		' including the early Exit Function returns inside the Try.
		Try

			' Holds one heading label per selected field; its length sets how many columns
			' (Columns style) or rows (Rows style) the field block spans.
			Dim IndexField() As String
			Dim ActiveCellAddress As String
			Dim RefAddress As String
			' Number of identifiers in the contiguous list that starts at the first identifier
			' cell; LoadData and the data formatting use it as the list length.
			Dim MacroRunNumber As Integer
			Dim NonCalcRow As Integer = 0
			Dim NonCalcRowEnd As Integer = 0
			Dim NonCalcCol As Integer = 0
			Dim NonCalcColEnd As Integer = 0
			Dim DateStart As String
			Dim DateType As String
			Dim DateEnd As String
			Dim NbrMonths As String
			Dim NbrYears As String
			Dim IndexRowCount As Integer
			Dim StartRow As Integer
			Dim EndRow As Integer
			Dim StartCol As Integer
			Dim EndCol As Integer
			' Sheet row that holds the headings in Columns style; set only when headings are
			' shown.
			Dim CDWHeadingRow As Integer
			' Sheet column that holds the headings in Rows style; it stays 0 otherwise, so it is
			' read only in Rows-style heading code.
			Dim CDWHeadingColumn As Integer
			Dim Col_Data2 As Integer
			Dim Row_Data2 As Integer
			Dim Col_selLetter1 As String
			Dim Col_selLetter2 As String
			Dim Col_selLetter3 As String
			Dim Col_sel_Letter As String
			Dim Col_selEnd As String
			Dim CursorLetter2 As String

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Check for a Workbook Open
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			If ExcelApp.Workbooks.Count < 1 Then
				MsgBox("You must open an Excel workbook to use ZenvaNix.", , "Workbook Not Found")
				Master = False
				Exit Function
			End If


			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Check for a cell in edit mode
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			If Not ExcelApp.CommandBars("Standard").Controls("Open").Enabled Then
				' Excel disables the Open control on the Standard command bar while a cell is
				' being edited, so a disabled control is taken to mean edit mode.
				MsgBox("Excel is currently in cell edit mode. " & _
				   " Please complete your cell entry and try" & _
				   " ZenvaNix again.", , "Cell Edit Mode Error")
				Master = False
				Exit Function
			End If

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Make sure there is a value inserted in the cell.
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			If ExcelApp.ActiveCell.Text = "" Then
				' The test reads the cell's displayed Text, so a cell whose formula shows nothing
				' is rejected as well.
				MsgBox("The selected cell must contain a valid data request identifier.", vbCritical, "Missing Required Data")
				Master = False
				Exit Function
			End If

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Save the current workbook and worksheet
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			SheetName = ExcelApp.ActiveWorkbook.Name
			' SheetName holds the workbook name and SheetNbr the worksheet name; later cell access
			' goes through these two rather than the active sheet, so it stays on the sheet that
			' was active here.
			SheetNbr = ExcelApp.ActiveSheet.Name

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Initialize Form Display Values
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			If MacroRunNumberFirstTime <> 1 Then
				DateStart = "Default"
				DateType = "Default"
				DateEnd = "no"
				NbrMonths = "no"
				NbrYears = "no"
				MacroRunNumberFirstTime = 1
			End If


			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Set the FeedType and show form
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			If ActionType = ZenvaNixActionType.Normal Then
				' ShowDialog is modal. The feed type and the first-symbol location text are copied
				' back before the Cancel check, so they are kept even when the user cancels.
				CDXS.ShowDialog()
				Common.FeedType = CDXS.FeedType
				LastIdentifierLoc = CDXS.txtFirstSymLoc.Text

				If CDXS.Cancel Then
					ExcelApp.ScreenUpdating = True
					' The cancel path and the error path each lift a CurrentActionNumber of 0 to 1
					' before returning False.
					If CurrentActionNumber = 0 Then
						CurrentActionNumber = 1
					End If
					Master = False
					Exit Function
				End If

				If CDXS.AppERR = True Then
					MsgBox("An unknown error has occurred!", vbCritical, "Unknown Application Error")
					ExcelApp.ScreenUpdating = True
					If CurrentActionNumber = 0 Then
						CurrentActionNumber = 1
					End If
					Master = False
					Exit Function
				End If

				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				'   Collect the selected fields
				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				Dim FieldIDs As String = ""
				Dim FieldNames As String = ""
				Dim FieldDisplayNames As String = ""
				Dim FS As ZenvaNixDataField

				' The three strings are built only when at least one field is selected; each item
				' is a ZenvaNixDataField and contributes its ID, name and display name, each
				' followed by a comma.
				If Not CDXS.lstbSelected.Items.Count <= 0 Then

					For Each FS In CDXS.lstbSelected.Items
						FieldIDs &= FS.FieldID & ","
						FieldNames &= FS.FieldName.ToString & ","
						FieldDisplayNames &= FS.FieldDisplayName.ToString & ","
					Next

					' Each string drops its trailing comma, so "1,2," becomes "1,2". The list
					' count was checked above, so at least one comma is always present here.
					FieldIDs = FieldIDs.Substring(0, FieldIDs.Length - 1)
					FieldNames = FieldNames.Substring(0, FieldNames.Length - 1)
					FieldDisplayNames = FieldDisplayNames.Substring(0, FieldDisplayNames.Length - 1)

					'NOTE: Save the name and display name in the registry so they are
					'      used as the last used field names for this feed
					Dim RegStr As String = FieldDisplayNames & "|" & FieldNames & "|" & FieldIDs
					' Stored under the feed type as the display names, the names and the IDs
					' joined by "|", so display names "Price,Vol", names "PRC,VOL" and IDs "1,2"
					' give "Price,Vol|PRC,VOL|1,2" before Common.EncryptString is applied with
					' frmZenvaNix.LastFieldsKey.
					RegistryHelper.SetValue(CDXS.FeedType, Common.EncryptString(RegStr, frmZenvaNix.LastFieldsKey))

				End If

				If CDXS.optInColumns.Checked Then
					' The two constructor calls differ only in the list style. Everything after
					' this point reads the request settings from _LastRequest, which lets a
					' non-Normal action replay them without showing the dialog.
					_LastRequest = New LastRequest(CDXS.FeedType, CDXS.FirstSymbolLocation, _
												   FieldIDs, FieldNames, FieldDisplayNames, LastRequest.IndexListStyles.Columns, CDXS.optNoRangeOverride.Checked, CDXS.optRangeOverride.Checked, _
												   CDXS.chkShowHeadings.Checked, CDXS.chkDataFormatting.Checked, CDXS.DataFeeds)
				Else
					_LastRequest = New LastRequest(CDXS.FeedType, CDXS.FirstSymbolLocation, _
												   FieldIDs, FieldNames, FieldDisplayNames, LastRequest.IndexListStyles.Rows, CDXS.optNoRangeOverride.Checked, CDXS.optRangeOverride.Checked, _
												   CDXS.chkShowHeadings.Checked, CDXS.chkDataFormatting.Checked, CDXS.DataFeeds)
				End If
			End If

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Parse out fieldnames based on comma delimiters
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			IndexField = Split(_LastRequest.SelectedFieldHeaders, ",")

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Turn screen updating ON
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			ExcelApp.ScreenUpdating = True

			'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Parse out user cell reference
			'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			ActiveCellAddress = UCase(Trim(_LastRequest.LastIdentifierLoc))
			' The trimmed, upper-cased location is passed through Common.RefAddress_chk and the
			' result goes to Range. Row_sel and Col_sel, which are not local to this function,
			' mark the first identifier cell that every later position is measured from.
			RefAddress = Common.RefAddress_chk(ExcelApp, ActiveCellAddress)
			Dim StartRng As Object
			StartRng = ExcelApp.Range(RefAddress)
			Row_sel = StartRng.row
			Col_sel = StartRng.Column

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Find the End, Close Range.  Used for Date Loop
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			If _LastRequest.IndexListStyle = LastRequest.IndexListStyles.Columns Then
				' In Columns style the identifiers run down a column, so the scan starts from
				' their first row; in Rows style they run across a row, so it starts from their
				' first column.
				NonCalcRow = Row_sel
			Else
				NonCalcCol = Col_sel
			End If

			If _LastRequest.IndexListStyle = LastRequest.IndexListStyles.Columns Then
				' Scans down from the row after the first identifier and stops at the first cell
				' whose trimmed value is empty, so the end is the last filled row. For identifiers
				' in B5:B9 with B10 empty, RowLook 5 reaches row 10 and NonCalcRowEnd = 5 + 5 - 1
				' = 9.
				For RowLook As Integer = 1 To MaxRowIndex
					' When the next row would be one past the sheet's last row, the list is taken
					' to run to the bottom edge.
					If NonCalcRow + RowLook = MaxRowIndex + 1 Then
						NonCalcRowEnd = MaxRowIndex
						Exit For
					End If
					If Trim(ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Cells(NonCalcRow + RowLook, Col_sel).Value) = "" Then
						NonCalcRowEnd = NonCalcRow + RowLook - 1
						Exit For
					End If
				Next
			Else
				' The same scan run rightward along the identifier row, ending at the last filled
				' column or at the sheet's right edge.
				For ColLook As Integer = 1 To MaxColIndex
					If NonCalcCol + ColLook = MaxColIndex + 1 Then
						NonCalcColEnd = MaxColIndex
						Exit For
					End If
					If Trim(ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Cells(Row_sel, NonCalcCol + ColLook).Value) = "" Then
						NonCalcColEnd = NonCalcCol + ColLook - 1
						Exit For
					End If
				Next
			End If

			'---------------------------------------------------------------------------------
			'   Tally the MacroRunNumber.  Equals Number of Identifiers Requested
			'---------------------------------------------------------------------------------
			If _LastRequest.IndexListStyle = LastRequest.IndexListStyles.Columns Then
				' Count of identifiers, inclusive of both ends: rows 5 to 9 give 9 - 5 + 1 = 5.
				MacroRunNumber = NonCalcRowEnd - NonCalcRow + 1
			Else
				MacroRunNumber = NonCalcColEnd - NonCalcCol + 1
			End If

			'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Turn screen updating OFF for faster performance
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			ExcelApp.ScreenUpdating = False

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   set for heading
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			IndexRowCount = IndexField.Length
			' In Columns style the block covers the identifier rows plus one heading row above
			' them when headings are on, and one column per field to the right of the identifier
			' column. With identifiers in B5:B9, three fields and headings on, the block is rows 4
			' to 9 and columns 3 to 5 (C:E).
			If _LastRequest.IndexListStyle = LastRequest.IndexListStyles.Columns Then
				If _LastRequest.ShowHeadings Then
					StartRow = NonCalcRow - 1
				Else
					StartRow = NonCalcRow
				End If
				EndRow = NonCalcRowEnd

				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				'   set the columns used by the fields
				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				StartCol = Col_sel + 1
				EndCol = Col_sel + IndexRowCount

				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				'   if data is in a column bypass the column
				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				If _LastRequest.NoRangeOverride Then
' The scan restarts from here after each move, so the placement is final only once a full pass
' over the block finds every cell empty.
skiprowup:
					Do While True
						For StopColLook As Integer = StartCol To EndCol
							For StopRowLook As Integer = StartRow To EndRow
								' Row 0 only arises when headings are on and the first identifier
								' is in row 1; it is not a sheet row, so it is skipped.
								If StopRowLook <> 0 Then
									''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
									'   do not overwrite valid data
									''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
									If Not Common.IsEmpty(ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Cells(StopRowLook, StopColLook).Value) Then
										' Moves the block to start just past the column holding
										' data while keeping its width. With StartCol 3, EndCol 5
										' and data in column 4, the shift is 4 - 3 + 1 = 2, giving
										' StartCol 5 and EndCol 7, still three columns.
										EndCol = EndCol + (StopColLook - StartCol) + 1
										StartCol = StopColLook + 1
										'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
										'   exit the for loop and start at the top
										'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
										GoTo skiprowup
									End If
								End If
							Next

						Next

						Exit Do
					Loop
				End If
			End If


			' In Rows style the block covers the identifier columns plus one heading column to
			' their left when headings are on, and one row per field below the identifier row.
			If _LastRequest.IndexListStyle = LastRequest.IndexListStyles.Rows Then
				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				'   set the left column of the range
				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				If _LastRequest.ShowHeadings Then
					StartCol = NonCalcCol - 1
				Else
					StartCol = NonCalcCol
				End If
				EndCol = NonCalcColEnd

				'   set the rows used by the fields
				StartRow = Row_sel + 1
				EndRow = Row_sel + IndexRowCount

				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				'   if data is on the row bypass the row
				''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
				If _LastRequest.NoRangeOverride Then
skiprowdown:
					Do While True
						For StopRowLook As Integer = StartRow To EndRow
							For StopColLook As Integer = StartCol To EndCol
								''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
								'   Do not over write valid data.
								''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
								If StopColLook <> 0 Then
									If Not Common.IsEmpty(ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Cells(StopRowLook, StopColLook).Value) Then
										'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
										'   must end at the lowest index listing     
										'   adjust the end point 
										'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
										EndRow = EndRow + (StopRowLook - StartRow) + 1
										StartRow = StopRowLook + 1
										'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
										'   exit the for loop and start at the top
										'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
										GoTo skiprowdown
									End If
								End If
							Next
						Next

						Exit Do
					Loop
				End If
			End If

#Region "Check for header fit"
			'-----------
			'   Check that the headings fit and do not overwrite data.
			'-----------
			Dim HeadingOverwrite As Boolean = False

			' Walks every cell of the block. A row or column of 0 turns headings off and moves the
			' block start back to the sheet edge, and the first merged cell met unmerges the whole
			' block and ends the walk at no_problem.
			For JALRARENRow As Integer = StartRow To EndRow
				For FieldColumn As Integer = StartCol To EndCol
					' A heading row of 0 means the first symbol is in row 1. Headings are turned
					' off and the block, with the loop variable, starts at row 1 so the cell reads
					' below stay on the sheet.
					If JALRARENRow = 0 Then
						MsgBox("Headings will not be shown since you have a data reference in the first row of the spreadsheet!", MsgBoxStyle.Exclamation, "Headings Will Not Fit")
						JALRARENRow = 1
						StartRow = 1
						_LastRequest.ShowHeadings = False
					End If

					If HeadingOverwrite Then
					Else
						' Column 0 only occurs in Rows style when the first identifier is in
						' column A. HeadingOverwrite makes the message appear once, because the
						' reset loop variable and StartCol are 1 on every later pass.
						If FieldColumn = 0 Then
							HeadingOverwrite = True
							MsgBox("Headings will not be shown since you have a data reference in the first column of the spreadsheet!", MsgBoxStyle.Exclamation, "Headings Will Not Fit")
							FieldColumn = 1
							StartCol = 1
							_LastRequest.ShowHeadings = False
						End If
					End If

					If FieldColumn <> 0 Then
						' Any merged cell inside the block causes the full block StartRow to
						' EndRow and StartCol to EndCol to be unmerged in one call, and the jump
						' then skips the rest of the walk.
						If ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Cells(JALRARENRow, FieldColumn).MergeCells = True Then
							Col_selLetter1 = Common.ColumnLetter(StartCol)
							Col_selLetter2 = Common.ColumnLetter(EndCol)
							ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Range(Col_selLetter1 & StartRow & ":" & Col_selLetter2 & EndRow).MergeCells = False
							GoTo no_problem
						End If
					Else
						'Row 0 does not exist in Excel, printing anything on row 0 crushes data on row 1.
					End If
				Next
			Next
no_problem:

#End Region

#Region "Column Rows and Header fill and format code"
			' The first row (Columns style) or first column (Rows style) of the block becomes the
			' heading line, and the block start moves past it so that the data origin handed to
			' LoadData excludes the headings.
			If _LastRequest.ShowHeadings Then

				If _LastRequest.IndexListStyle = LastRequest.IndexListStyles.Columns Then
					CDWHeadingRow = StartRow
					StartRow += 1
				Else

					CDWHeadingColumn = StartCol
					StartCol += 1
				End If


				Col_selLetter1 = Common.ColumnLetter(StartCol)
				Col_selLetter2 = Common.ColumnLetter(EndCol)

				If _LastRequest.IndexListStyle = LastRequest.IndexListStyles.Columns Then
					' Each label goes into the heading row at StartCol plus its index. A label
					' starting with "- - -" keeps its position but gets an empty heading, and its
					' column is still set to width 15, so the headings stay aligned with the field
					' order.
					ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Rows(CDWHeadingRow).RowHeight = 18

					For Col_Num As Integer = 0 To UBound(IndexField)
						Dim IndexColStart2 As Integer = StartCol + Col_Num
						If Left(IndexField(Col_Num).ToString, 5) <> "- - -" Then
							ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Cells(CDWHeadingRow, IndexColStart2) = IndexField(Col_Num).ToString
							ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Columns(IndexColStart2).ColumnWidth = 15
						Else
							ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Cells(CDWHeadingRow, IndexColStart2) = ""
							ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Columns(IndexColStart2).ColumnWidth = 15
						End If
					Next
				Else

					' Rows style mirrors this: the heading column gets width 15 and the labels run
					' down it from StartRow, each row set to height 18.
					ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Columns(CDWHeadingColumn).ColumnWidth = 15

					For Row_Data As Integer = 0 To UBound(IndexField)
						Dim IndexRowStart2 As Integer = StartRow + Row_Data
						If Left(IndexField(Row_Data).ToString, 5) <> "- - -" Then
							ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Cells(IndexRowStart2, CDWHeadingColumn) = IndexField(Row_Data).ToString
							ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Rows(IndexRowStart2).RowHeight = 18
						Else
							ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Cells(IndexRowStart2, CDWHeadingColumn) = ""
							ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Rows(IndexRowStart2).RowHeight = 18
						End If
					Next
				End If
			End If
#End Region

#Region " fill header fields to excel"
			' Heading cells get bold 7-point text, centred and wrapped with General format.
			' Entries starting with "- - -" are skipped, so their cells keep whatever format they
			' already had.
			If _LastRequest.ShowHeadings Then
				Col_Data2 = StartCol
				Row_Data2 = StartRow
				If _LastRequest.IndexListStyle = LastRequest.IndexListStyles.Columns Then
					For Col_Num As Integer = 0 To UBound(IndexField)
						Col_Data2 = StartCol + Col_Num
						If Left(IndexField(Col_Num).ToString, 5) <> "- - -" Then
							With ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).cells(CDWHeadingRow, Col_Data2).Font
								.FontStyle = "Bold"
								.Size = 7
								.Strikethrough = False
								.Superscript = False
								.Subscript = False
								.OutlineFont = False
								.Shadow = False
								.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
								.ColorIndex = xlAutomatic
							End With
							With ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).cells(CDWHeadingRow, Col_Data2)
								.HorizontalAlignment = xlCenter
								.VerticalAlignment = xlCenter
								.WrapText = True
								.Orientation = 0
								.AddIndent = False
								.ShrinkToFit = False
								.MergeCells = False
								.NumberFormat = "General"
							End With
						End If
					Next
				Else
					'set row widths
					Col_selLetter3 = Common.ColumnLetter(CDWHeadingColumn)
					For Row_Data As Integer = 0 To UBound(IndexField)
						Row_Data2 = StartRow + Row_Data
						If Left(IndexField(Row_Data).ToString, 5) <> "- - -" Then
							With ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Range(Col_selLetter3 & Row_Data2).Font
								.FontStyle = "Bold"
								.Size = 7
								.Strikethrough = False
								.Superscript = False
								.Subscript = False
								.OutlineFont = False
								.Shadow = False
								.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
								.ColorIndex = xlAutomatic
							End With
							With ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Range(Col_selLetter3 & Row_Data2)
								.HorizontalAlignment = xlCenter
								.VerticalAlignment = xlCenter
								.WrapText = True
								.Orientation = 0
								.AddIndent = False
								.ShrinkToFit = False
								.MergeCells = False
								.NumberFormat = "General"
							End With
						End If
					Next
				End If
			End If

#End Region


#Region "fill index data"
			'Calculate once to save time and performance
			Col_Data2 = StartCol
			Row_Data2 = StartRow

			' Formats where the values will land. In Columns style each field column is formatted
			' over the identifier rows Row_sel to Row_sel + MacroRunNumber - 1, so Row_sel 5 and
			' five identifiers give rows 5 to 9, with regular 8-point text that is right aligned
			' and shrunk to fit.
			If _LastRequest.DataFormating Then
				If _LastRequest.DataFormating And _LastRequest.IndexListStyle = LastRequest.IndexListStyles.Columns Then
					For Col_Num As Integer = 0 To UBound(IndexField)
						Col_Data2 = StartCol + Col_Num
						Col_selLetter1 = Common.ColumnLetter(Col_Data2)
						If Left(IndexField(Col_Num).ToString, 5) <> "- - -" Then
							ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Columns(Col_Data2).ColumnWidth = 15
							With ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Range(Col_selLetter1 & Row_sel & ":" & Col_selLetter1 & Row_sel + MacroRunNumber - 1).Font
								.FontStyle = "Regular"
								.Size = 8
								.Strikethrough = False
								.Superscript = False
								.Subscript = False
								.OutlineFont = False
								.Shadow = False
								.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
							End With
							With ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Range(Col_selLetter1 & Row_sel & ":" & Col_selLetter1 & Row_sel + MacroRunNumber - 1)
								.HorizontalAlignment = xlRight
								.VerticalAlignment = xlCenter
								.WrapText = False
								.Orientation = 0
								.AddIndent = False
								.ShrinkToFit = True
								.MergeCells = False
								.NumberFormat = "General"
							End With
						End If
					Next
					' Setting RowHeight through a column-A range resizes the whole identifier
					' rows, so every column in those rows gets height 18.
					ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).range("A" & Row_sel & ":" & "A" & Row_sel + MacroRunNumber - 1).RowHeight = 18


				Else
					' In Rows style each field row is formatted across the identifier columns
					' Col_sel to Col_sel + MacroRunNumber - 1, and those columns then get width
					' 15.
					For Row_Data As Integer = 0 To UBound(IndexField)
						Row_Data2 = StartRow + Row_Data
						If Left(IndexField(Row_Data).ToString, 5) <> "- - -" Then
							Col_sel_Letter = Common.ColumnLetter(Col_sel)
							Col_selEnd = Col_sel + MacroRunNumber - 1
							CursorLetter2 = Common.ColumnLetter(Col_selEnd)
							With ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Range(Col_sel_Letter & Row_Data2 & ":" & CursorLetter2 & Row_Data2).Font
								.FontStyle = "Regular"
								.Size = 8
								.Strikethrough = False
								.Superscript = False
								.Subscript = False
								.OutlineFont = False
								.Shadow = False
								.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
							End With

							With ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Range(Col_sel_Letter & Row_Data2 & ":" & CursorLetter2 & Row_Data2)
								.HorizontalAlignment = xlRight
								.VerticalAlignment = xlCenter
								.WrapText = False
								.Orientation = 0
								.AddIndent = False
								.ShrinkToFit = True
								.MergeCells = False
								.NumberFormat = "General"
							End With
						End If
					Next

					For Col_Num As Integer = Col_sel To Col_sel + MacroRunNumber - 1
						ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Columns(Col_Num).ColumnWidth = 15
					Next
				End If
			End If


#End Region

			Col_Data2 = StartCol
			Row_Data2 = StartRow

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Clear the clipboard
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			ExcelApp.CutCopyMode = False

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Save the column letters for use in the borders
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			Col_selLetter1 = Common.ColumnLetter(StartCol)          '   first column
			' Col_selLetter3 is read only in the Rows-style border branch, the one case where
			' CDWHeadingColumn has been set.
			Col_selLetter2 = Common.ColumnLetter(EndCol)            '   last column
			Col_selLetter3 = Common.ColumnLetter(CDWHeadingColumn)  '   heading column

			'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Draw the borders around the headings and data
			'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			If _LastRequest.ShowHeadings Then
				' Draws a medium outline around the headings and the field block together and
				' clears the inner lines. In Columns style it starts at the heading row, and in
				' Rows style it starts at the heading column.
				With ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr)
					If _LastRequest.IndexListStyle = LastRequest.IndexListStyles.Columns Then
						'BORDER SECTION
						.Range(Col_selLetter1 & CDWHeadingRow & ":" & Col_selLetter2 & EndRow).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = xlMedium
						.Range(Col_selLetter1 & CDWHeadingRow & ":" & Col_selLetter2 & EndRow).Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = xlMedium
						.Range(Col_selLetter1 & CDWHeadingRow & ":" & Col_selLetter2 & EndRow).Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = xlMedium
						.Range(Col_selLetter1 & CDWHeadingRow & ":" & Col_selLetter2 & EndRow).Borders(xlEdgeRight).Weight = xlMedium
						.Range(Col_selLetter1 & CDWHeadingRow & ":" & Col_selLetter2 & EndRow).Borders(xlInsideVertical).LineStyle = Excel.XlLineStyle.xlLineStyleNone

						.Range(Col_selLetter1 & CDWHeadingRow & ":" & Col_selLetter2 & EndRow).Borders(xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlLineStyleNone

					Else

						.Range(Col_selLetter3 & StartRow & ":" & Col_selLetter2 & EndRow).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = xlMedium
						.Range(Col_selLetter3 & StartRow & ":" & Col_selLetter2 & EndRow).Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = xlMedium
						.Range(Col_selLetter3 & StartRow & ":" & Col_selLetter2 & EndRow).Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = xlMedium
						.Range(Col_selLetter3 & StartRow & ":" & Col_selLetter2 & EndRow).Borders(xlEdgeRight).Weight = xlMedium
						.Range(Col_selLetter3 & StartRow & ":" & Col_selLetter2 & EndRow).Borders(xlInsideVertical).LineStyle = Excel.XlLineStyle.xlLineStyleNone

						.Range(Col_selLetter3 & StartRow & ":" & Col_selLetter2 & EndRow).Borders(xlInsideHorizontal).LineStyle = Excel.XlLineStyle.xlLineStyleNone

					End If
				End With

			End If

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Select the first cell of the request
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Cells(Row_sel, Col_sel).Select

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   Load the data for the requested fields
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			ProtSheetCC = False

			Dim RowColUseDuringLoadData As String = "Columns"
			If _LastRequest.IndexListStyle = LastRequest.IndexListStyles.Rows Then
				RowColUseDuringLoadData = "Rows"
			End If
			Dim NoOverRideForDataExistsInTarget As Boolean = False
			If _LastRequest.NoRangeOverride Then
				NoOverRideForDataExistsInTarget = True
			End If


			' LoadData receives the identifier count and the block's first data cell after the
			' heading shift, along with the list style as the text "Columns" or "Rows" and the
			' other request settings. For a Normal action Common.FeedType is the value just taken
			' from the dialog.
			LoadData(MacroRunNumber, StartRow, StartCol, ActionType, Common.FeedType, _LastRequest.LastIdentifierLoc, _LastRequest.SelectedFieldIDs, _LastRequest.SelectedFieldNames, RowColUseDuringLoadData, _LastRequest.NoRangeOverride, _LastRequest.ShowHeadings, _LastRequest.DataFormating, ActionNumber)

			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			'   If data request failed then restore the worksheet to its original state
			''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
			If ErrAction = 2 Then
				If SheetProtect = 1 Then
					ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Protect("")
				End If
				ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Activate
				ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Cells(Row_sel, Col_sel).Select

				ExcelApp.DisplayAlerts = True
				ExcelApp.ScreenUpdating = True
				Master = False
				Exit Function
			Else

				' Screen updating has been off since the identifier count was taken and is turned
				' back on before the function returns True.
				ExcelApp.ScreenUpdating = True
				If Not ProtSheetCC Then
					NbrMonths = "yes"
				End If

				If Not ProtSheetCC Then
					NbrYears = "no"
				End If
				Master = True
				Exit Function
			End If

		Catch X As Exception
			' Same restore steps as the failed-request path, once the sheet and the first cell are
			' known, then the function returns False.
			MsgBox(X.Message)
			' SheetName is assigned only after the three readiness checks pass, and Row_sel and
			' Col_sel must be positive before the restore steps touch the sheet.
			If SheetName IsNot Nothing AndAlso Row_sel > 0 AndAlso Col_sel > 0 Then
				If SheetProtect = 1 Then
					ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Protect("")
				End If
				ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Activate
				ExcelApp.Workbooks.Item(SheetName).Worksheets.Item(SheetNbr).Cells(Row_sel, Col_sel).Select
			End If

			' Alerts and screen updating are restored whether or not the sheet could be restored,
			' so a failure after updating was turned off does not leave Excel with it off.
			ExcelApp.DisplayAlerts = True
			ExcelApp.ScreenUpdating = True
			Master = False
			Exit Function
		Finally
			' Runs on every exit from the Try, including each early Exit Function, so the dialog
			' is never left undisposed.
			CDXS.Dispose()
		End Try


	End Function
#End Region
#End Region

End Class ' AddinModule
