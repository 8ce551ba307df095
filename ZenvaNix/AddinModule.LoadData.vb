' Downloads address data for a list of codes on the active Excel sheet and writes the results back
' beside them. LoadData reads the codes down a column or across a row from the shared Row_sel and
' Col_sel position. It sends them to the ZipData service in batches of 150 with the decrypted
' session credentials and copies the plan usage counters that come back into Common. Each result
' row is written field by field, and Row_sel or Col_sel are shifted while writing and restored
' after each batch, so on entry they must point at the first code's cell. When the undo feature is
' on, each run, whether it succeeds, stops at the limit or fails, is recorded per workbook through
' UndoActions and SaveUndo.
Imports System.Windows.Forms
Imports System.Management
Imports System.Security
Imports System.Text.RegularExpressions
Imports Excel = Microsoft.Office.Interop.Excel
Imports Office = Microsoft.Office.Core
Imports ZenvaNix.DataService
Imports System.Data
Imports JALRAREN.Common


Partial Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

#Region "Properties / Variables"

#End Region

#Region "Get Data Procedure"

    ''' <summary>
    ''' Kinds of run a caller can pass to LoadData.
    ''' </summary>
    Private Enum ZenvaNixActionType
        Normal
        Refresh
        Undo
    End Enum

    ''' <summary>
    ''' Posnum is the number of codes to read. With IndexListStyle "Columns", codes run down from
    ''' Row_sel in column Col_sel and each result fills a row starting at Colleft. With any other
    ''' value, codes run right along row Row_sel and each result fills a column starting at row
    ''' Rowtop. SelectedFieldNames is a comma list of result column names in output order, where an
    ''' entry containing "- - -" marks a blank separator cell.
    ''' </summary>
    Private Sub LoadData(ByVal Posnum As Integer, ByVal Rowtop As Integer, ByVal Colleft As Integer, _
                            ByVal ActionType As ZenvaNixActionType, ByVal FeedType As String, ByVal FirstSymbolLocation As String, ByVal SelectedFieldIDs As String, _
                            ByVal SelectedFieldNames As String, ByVal IndexListStyle As String, ByVal OverrideRange As Boolean, ByVal Headings As Boolean, ByVal Formatting As Boolean, _
                            Optional ByVal ActionNumber As String = "")
        Dim ReturnData As DataSet
        Dim ActiveSheetName As String
        Dim ActiveWorkbookName As String
        Dim ErrMSG As Integer = 0
        Dim ErrBool As Boolean = False
        Dim currentColumn As Integer
        Dim currentRow As Integer
        Dim SymListlocStart As Integer
        Dim SymListlocEnd As Integer

        'Stores the active workbook name and sheet name before the pull begins to avoid errors when the user clicks on another cell.  Referencing the cells range causes this error.
        ActiveWorkbookName = ExcelApp.ActiveWorkbook.Name.ToString
        ActiveSheetName = ExcelApp.ActiveSheet.Name.ToString
        ' Codes per service call, and also the stride between batch offsets used when writing
        ' results.
        Dim currentBatchSize As Integer = 150

        Dim currentSymbolString As String = String.Empty

        Try
            '**** Get_Zip_+4_Data ****


            'intialize the global variable and progressbar.
            ExcelApp.EnableCancelKey = Excel.XlEnableCancelKey.xlErrorHandler
            ' Because EnableCancelKey is set to xlErrorHandler, pressing Esc during the pull
            ' raises error 18, which the Catch block reports as a user cancel.
            ExcelApp.DisplayStatusBar = True
            ExcelApp.StatusBar = "Downloading " + FeedType + " Data.  Please wait....."

            Dim symbolCell As Object
            Dim symbolList As String

            ' Records the first and last index of the code list along its direction; for example,
            ' Posnum 5 with Row_sel 3 in column style gives 3 to 7.
            If IndexListStyle = "Columns" Then
                SymListlocStart = Row_sel
                SymListlocEnd = Row_sel + Posnum - 1
            Else
                SymListlocStart = Col_sel
                SymListlocEnd = Col_sel + Posnum - 1
            End If


            symbolList = String.Empty

            ' Number of batches, rounded up: Posnum 320 gives Ceiling(2.13) = 3 batches, covering
            ' codes 1–150, 151–300 and 301–320. Posnum 0 gives no batches, so nothing is read or
            ' written.
            Dim loopCount As Integer = CInt(Math.Ceiling(Posnum / currentBatchSize))
            'Iterates through the range on groups of 150, sending data to the data service.
            For OuterLoopCount As Integer = 0 To loopCount - 1

                Dim currentBatchList As New List(Of String)
                'iterates second loop of the 150 group chunks
                For secondInnerLoopCount As Integer = (OuterLoopCount * currentBatchSize + 1) To Math.Min(Posnum, (OuterLoopCount + 1) * currentBatchSize)
                    'checks if the math is done vertically or horizontally and iterates through the cells of the top row.
                    With ExcelApp.Workbooks(ActiveWorkbookName).Worksheets(ActiveSheetName)
                        If IndexListStyle = "Columns" Then
                            ' Codes are read as displayed text, trimmed and upper-cased. An empty
                            ' cell still adds an empty string, so each code keeps its position in
                            ' the batch.
                            symbolCell = .Cells(Row_sel + (secondInnerLoopCount - 1), Col_sel)
                            currentSymbolString = UCase(Trim(symbolCell.Text))
                        Else
                            symbolCell = .Cells(Row_sel, Col_sel + (secondInnerLoopCount - 1))
                            currentSymbolString = UCase(Trim(symbolCell.Text))
                        End If
                    End With

                    currentBatchList.Add(currentSymbolString)
                Next

                Dim service As New ZipData
                ' Credentials are decrypted with SystemPassCode from the encrypted session values,
                ' once for every batch.
                Dim username = Common.DecryptString(Common.SessionUsername, SystemPassCode)
                Dim password = Common.DecryptString(Common.SessionPassword, SystemPassCode)

                ' Only these three feed names have a case. Any other FeedType leaves ReturnData
                ' unset, so reading table 0 below throws and the Catch block shows the
                ' data-unavailable message.
                Select Case FeedType
                    'case is JALRARENCanadainaData
                    Case "JALRARENCanadianData"
                        ReturnData = service.GetCanadian(username, password, currentBatchList, False)
                    Case "JALRARENZip4Data"
                        ReturnData = service.GetZip4(username, password, currentBatchList, False)
                    Case "JALRARENTigerData"
                        ReturnData = service.GetTiger(username, password, currentBatchList, False)
                End Select

                ' Table 0 holds a single row of plan counters, which are copied into the shared
                ' Common values after every batch.
                Dim limit As Long = ReturnData.Tables(0).Rows(0)("DataPlanLimit")
                Dim used As Long = ReturnData.Tables(0).Rows(0)("TotalUsed")
                Dim remaining As Long = ReturnData.Tables(0).Rows(0)("TotalRemaining")
                Dim issub As Boolean = ReturnData.Tables(0).Rows(0)("IsSubscription")

                Common.DataPlan_Limit = limit
                Common.Total_Used = used
                Common.Total_Remaining = remaining
                Common.IsSubscription = issub

                Dim symbolData As New List(Of String)

                Dim SelectedFieldIDsArray = Split(SelectedFieldIDs, ",")
                Dim SelectedFieldNamesArray = Split(SelectedFieldNames, ",")

                ' Col_sel is lowered by one for the write phase. The row-style writes add the 1
                ' back, and the step after the batch restores it.
                Col_sel = Col_sel - 1
                ' Stops once usage exceeds the plan limit by more than one batch. With limit 1000
                ' and 1200 used, the gap is 200 > 150, so every position from this batch's start
                ' to Posnum gets the limit message and the sub exits, with Finally still running.
                ' A gap of 100 lets the batch be written.
                If ((used - limit) > currentBatchSize) Then
                    For y = (OuterLoopCount * currentBatchSize) To Posnum - 1
                        With ExcelApp.Workbooks(ActiveWorkbookName).Worksheets(ActiveSheetName)
                            For i = 0 To SelectedFieldNamesArray.Length - 1
                                If (IndexListStyle = "Columns") Then
                                    currentColumn = Colleft
                                    .Cells(y + Row_sel, currentColumn) = "Your calculation limit of " & limit & " has been exceeded."
                                    currentColumn = currentColumn + 1
                                Else
                                    currentRow = Rowtop
                                    .Cells(currentRow, y + Col_sel + 1) = "Your calculation limit of " & limit & " has been exceeded."
                                    currentRow = currentRow + 1
                                End If
                            Next
                        End With
                    Next
                    Exit Sub

                End If

                'Loops for every 150 rows of data that have been fetched, the rows are pushed into the main spreadsheet using the previously determined coordinates.
                For Each row As DataRow In ReturnData.Tables(1).Rows
                    ' The n-th row of table 1 is written at the n-th code's position of this
                    ' batch, so the placement depends on results arriving in request order.
                    symbolData.Clear()

                    ' Starts as "N/A", so a result table without an error_message column marks
                    ' every field "N/A". Only an empty error_message lets the field values
                    ' through.
                    Dim currentErrorString As String = "N/A"
                    For Each column As DataColumn In ReturnData.Tables(1).Columns
                        If column.ColumnName = "error_message" Then
                            currentErrorString = row("error_message").ToString.Trim
                            Exit For
                        End If
                    Next

                    ' A non-empty error fills every selected field, separators included, with the
                    ' error text.
                    If (currentErrorString.Length <> 0) Then
                        For Each sfn As String In SelectedFieldNamesArray
                            symbolData.Add(currentErrorString)
                        Next

                    Else

                        For Each sfn As String In SelectedFieldNamesArray
                            ' Separator entries get an empty value so the later index lookups stay
                            ' aligned with SelectedFieldNamesArray.
                            If sfn.Contains("- - -") = True Then
                                symbolData.Add(String.Empty)
                                Continue For
                            End If

                            ' A value is taken only when a result column with exactly that name
                            ' exists.
                            For Each column As DataColumn In ReturnData.Tables(1).Columns
                                If column.ColumnName = sfn Then
                                    symbolData.Add(row(sfn).ToString.Trim)
                                    Exit For
                                End If
                            Next
                        Next

                    End If

                    ' Column style: the result goes across one row starting at Colleft, on row
                    ' Row_sel plus the batch offset, and Row_sel moves down one per result. In the
                    ' second batch with Row_sel 2, the first result lands on row 152.
                    If (IndexListStyle = "Columns") Then

                        currentColumn = Colleft
                        With ExcelApp.Workbooks(ActiveWorkbookName).Worksheets(ActiveSheetName)
                            For i = 0 To SelectedFieldNamesArray.Length - 1
                                'Check for separator
                                If (SelectedFieldNamesArray(i).Contains("- - -") = True) Then
                                    ' Separators get an empty cell, empty values show "N/A", and
                                    ' zip5 values go through Common.FormatZip before being
                                    ' written.
                                    .cells(Row_sel + (OuterLoopCount * currentBatchSize), currentColumn) = String.Empty
                                ElseIf (symbolData(i).Length = 0) Then
                                    .Cells(Row_sel + (OuterLoopCount * currentBatchSize), currentColumn) = "N/A"
                                Else
                                    If (SelectedFieldNamesArray(i) = "zip5") Then
                                        .Cells(Row_sel + (OuterLoopCount * currentBatchSize), currentColumn) = Common.FormatZip(symbolData(i))
                                    Else
                                        .Cells(Row_sel + (OuterLoopCount * currentBatchSize), currentColumn) = symbolData(i)
                                    End If
                                End If
                                currentColumn = currentColumn + 1
                            Next
                        End With
                        Row_sel += 1
                    Else
                        ' Row style: the result goes down one column starting at Rowtop. Col_sel +
                        ' 1 undoes the earlier decrement, and Col_sel moves right one per result.
                        currentRow = Rowtop
                        With ExcelApp.Workbooks(ActiveWorkbookName).Worksheets(ActiveSheetName)
                            For i = 0 To SelectedFieldNamesArray.Length - 1
                                If (SelectedFieldNamesArray(i).Contains("- - -") = True) Then
                                    .Cells(currentRow, Col_sel + 1 + (OuterLoopCount * currentBatchSize)) = String.Empty
                                ElseIf (symbolData(i).Length = 0) Then
                                    .Cells(currentRow, Col_sel + 1 + (OuterLoopCount * currentBatchSize)) = "N/A"
                                ElseIf (SelectedFieldNamesArray(i) = "zip5") Then
                                    .Cells(currentRow, Col_sel + 1 + (OuterLoopCount * currentBatchSize)) = Common.FormatZip(symbolData(i))
                                Else
                                    .Cells(currentRow, Col_sel + 1 + (OuterLoopCount * currentBatchSize)) = symbolData(i)
                                End If
                                currentRow = currentRow + 1
                            Next
                        End With
                        Col_sel += 1
                    End If
                Next

                If IndexListStyle = "Columns" Then
                    ' Undoes the per-row increments, so every batch, the last and shorter one
                    ' too, returns Row_sel to the first code's row. Col_sel + 1 reverses the
                    ' decrement made before writing.
                    Row_sel = Row_sel - ReturnData.Tables(1).Rows.Count
                    Col_sel = Col_sel + 1
                Else
                    ' Folds the +1 restore into the same step: after 150 results Col_sel went from
                    ' c-1 to c+149, and subtracting 150 then adding 1 returns c.
                    Col_sel = Col_sel - ReturnData.Tables(1).Rows.Count + 1
                End If

            Next

        Catch ex As Exception
            ' Error 18 is the user interrupt raised through the xlErrorHandler cancel key setting.
            ' Other errors, including service and sheet failures, get the generic message.
            If Err.Number = 18 Then
                ErrMSG = 2
                ErrBool = True

                ExcelApp.DisplayStatusBar = False
                MsgBox("ZenvaNix cancelled by user.", MsgBoxStyle.OkOnly, "Alert")
            Else
                MsgBox("Data is not currently available or another data access error occurred.", MsgBoxStyle.OkOnly, "Data Source Unavailable")
            End If

            ' In both cases the cancel key is disabled, the request's sheet is reactivated and the
            ' status bar is hidden; cells written by earlier batches stay as they are.
            ExcelApp.EnableCancelKey = Excel.XlEnableCancelKey.xlDisabled
            ErrBool = True

            ExcelApp.Workbooks(ActiveWorkbookName).Worksheets(ActiveSheetName).Activate()
            ExcelApp.DisplayStatusBar = False

            ErrMSG = 2
        Finally
            ' Runs after success, after the limit exit and after any error, so every call with the
            ' feature on adds one undo step.
            If (UseUndoAndRedoFeature) Then
                ' The entry belongs to the sheet of the request, also when the user switched
                ' workbooks or sheets during the download.
                ExcelApp.Workbooks(ActiveWorkbookName).Worksheets(ActiveSheetName).Activate()
                Dim excelWorkbookName As String = ExcelApp.ActiveWorkbook.Name
                Dim excelWorksheetName As String = ExcelApp.ActiveSheet.Name
                ' The active cell address is stored as the last identifier location for this undo
                ' entry.
                Dim lastIdentifierLocation As String = ExcelApp.ActiveCell.Address

                Dim excelActionData As UndoActionData
                ' An existing entry sets TotalActions to the new current number, so steps after
                ' the current one are no longer counted. A new entry starts from the values a new
                ' UndoActionData has, with both counters raised by one.
                If UndoActions.ContainsKey(excelWorkbookName) Then
                    excelActionData = DirectCast(UndoActions(excelWorkbookName), UndoActionData)
                    excelActionData.WorkbookName = excelWorkbookName
                    excelActionData.WorksheetName = excelWorksheetName
                    excelActionData.LastIdentifierLoc = lastIdentifierLocation
                    excelActionData.TotalActions = excelActionData.CurrentActionNumber + 1
                    excelActionData.CurrentActionNumber = excelActionData.CurrentActionNumber + 1
                    UndoActions(excelWorkbookName) = excelActionData
                Else
                    excelActionData = New UndoActionData
                    excelActionData.WorkbookName = excelWorkbookName
                    excelActionData.WorksheetName = excelWorksheetName
                    excelActionData.LastIdentifierLoc = lastIdentifierLocation
                    excelActionData.TotalActions = excelActionData.TotalActions + 1
                    excelActionData.CurrentActionNumber = excelActionData.CurrentActionNumber + 1
                    UndoActions(excelWorkbookName) = excelActionData
                End If
                ' Persists the entry under its workbook, sheet, action number and cell address.
                SaveUndo(excelActionData.WorkbookName, excelActionData.WorksheetName, excelActionData.CurrentActionNumber, excelActionData.LastIdentifierLoc)
            End If
            ExcelApp.DisplayStatusBar = False
        End Try
    End Sub

#End Region

End Class
