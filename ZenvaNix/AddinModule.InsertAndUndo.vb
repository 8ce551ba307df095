' Lets the user insert data into the active Excel cell through a dialog, and optionally snapshots
' the workbook so the change can be undone. The insert click handler runs a fixed sequence:
' registration check, one-time feed download, plan-limit check and cell validation. If the undo
' feature is on, it then saves a numbered snapshot, shows the dialog, and either records a second
' snapshot or calls PerformUndo. Undo state is kept per workbook name in the UndoActions hashtable
' and mirrored in the module-level CurrentActionNumber and LastIdentifierLoc fields. Snapshots and
' working copies all live under StoragePath as "ZenvaNixUndo_<n>_<name>" and "<name>".
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports System.Management
Imports AddinExpress.MSO
Imports ZenvaNix.DataService
Imports JALRAREN.Data.Entities

Partial Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

#Region " Events Handlers "

    ''' <summary>
    ''' Each early Exit Sub still passes through the Finally block, so the wait cursor set below is
    ''' always restored.
    ''' </summary>
    Private Sub cmbtnInsertZenvaNixData_Click(ByVal sender As System.Object) _
        Handles cmbtnInsertZenvaNixData.Click
        ExcelApp.Cursor = Excel.XlMousePointer.xlWait
        Try

            If Not Common.CheckReg() Then Exit Sub
            '1. check to see if the user has their data feeds loaded

            If Common.DataFeeds Is Nothing Then

                ' Feeds are loaded once per session, since Common.DataFeeds stays set after a
                ' successful download. Stored workbooks from earlier sessions are cleared just
                ' before that first download.
                ClearPreviousSessionData()

                ' DownloadDataFeeds returns False after it has already shown its own error, so the
                ' handler simply stops here.
                If Not DownloadDataFeeds() Then
                    Exit Sub
                End If

            End If

            '1.5 First make sure the user is not trying yo cheat the system by check if max transaction limit is expired
            If Common.IsPlanLimitReached(True, String.Empty) Then
                Exit Sub
            End If

            If ExcelApp.ActiveCell Is Nothing Then
                MessageBox.Show("The selected cell must contain a valid data index.", _
                                "Missing Required Data", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
                Exit Sub
            End If

            ' InStr returns a position, and any nonzero position counts as True, so text such as
            ' "#Error" or "error: bad id" anywhere in the cell rejects it.
            If InStr(1, LCase(ExcelApp.ActiveCell.Value), "error") Then
                MessageBox.Show("The selected cell must contain a valid data index.", _
                                "Missing Required Data", _
                                MessageBoxButtons.OK, _
                                MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Takes a before-snapshot of the workbook before the dialog changes anything.
            If UseUndoAndRedoFeature = True Then

                ' Marks that a snapshot is in progress while the following save steps run.
                SavingUndo = True
                ' InStr returns 0 when the name has no ".xls", as with an unsaved "Book1". That
                ' workbook is first saved into StoragePath so SaveUndo and ApplyUndo can address
                ' it by file name. ".xlsx" also contains ".xls", so it is left as is.
                Dim xlsPosition As Integer = InStr(ExcelApp.ActiveWorkbook.Name, ".xls")
                If xlsPosition = 0 Then
                    ExcelApp.ActiveWorkbook.SaveAs(StoragePath & ExcelApp.ActiveWorkbook.Name)
                End If

                Dim ActiveWorkbookname As String = ExcelApp.ActiveWorkbook.Name
                Dim ActiveSheetName As String = ExcelApp.ActiveSheet.Name
                Dim ActiveCellAddress As String = ExcelApp.ActiveCell.Address

                '3. set hash table values
                Dim CurrentUndoAction As UndoActionData
                If UndoActions.ContainsKey(ActiveWorkbookname) Then
                    CurrentUndoAction = CType(UndoActions.Item(ActiveWorkbookname), UndoActionData)
                    CurrentUndoAction.WorkbookName = ActiveWorkbookname
                    CurrentUndoAction.WorksheetName = ActiveSheetName
                    CurrentUndoAction.LastIdentifierLoc = ActiveCellAddress
                    ' Setting TotalActions to the new action number drops any redo history beyond
                    ' the current point. For example, Current 2 and Total 4 become Current 3 and
                    ' Total 3.
                    CurrentUndoAction.TotalActions = CurrentUndoAction.CurrentActionNumber + 1
                    CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber + 1
                    UndoActions.Item(ActiveWorkbookname) = CurrentUndoAction
                Else
                    CurrentUndoAction = New UndoActionData
                    CurrentUndoAction.WorkbookName = ActiveWorkbookname
                    CurrentUndoAction.WorksheetName = ActiveSheetName
                    CurrentUndoAction.LastIdentifierLoc = ActiveCellAddress
                    CurrentUndoAction.TotalActions = CurrentUndoAction.TotalActions + 1
                    CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber + 1
                    UndoActions.Add(ActiveWorkbookname, CurrentUndoAction)
                End If


                '3.5 Backup current workbook with relevant suffix before charges
                SaveUndo(CurrentUndoAction.WorkbookName, CurrentUndoAction.WorksheetName, CurrentUndoAction.CurrentActionNumber, CurrentUndoAction.LastIdentifierLoc)
                ' Keeps the module-level fields in step with this workbook's hashtable entry.
                CurrentActionNumber = CurrentUndoAction.CurrentActionNumber
                LastIdentifierLoc = CurrentUndoAction.LastIdentifierLoc

                If CurrentUndoAction.CurrentActionNumber = 0 Then
                    ShowHideUndoButtons(False)
                    ShowHideRedoButtons(False)
                Else
                    ShowHideUndoButtons(True)
                End If

                ' In the existing-entry branch the two counts are set equal, so redo is hidden
                ' right after a new action.
                If CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.TotalActions Then
                    ShowHideRedoButtons(False)
                Else
                    ShowHideRedoButtons(True)
                End If


                SavingUndo = False
            End If

            Dim createUndoRecord As Boolean = False

            ' The dialog gets the session credentials and the last feed type. The feed type chosen
            ' in the dialog is written back so the next insert starts with it.
            Using frm As New frmInsertCFData(ExcelApp, Common.SessionUsername, Common.SessionPassword, Common.FeedType)

                '4. get results
                frm.ShowDialog()

                '5. call processing routine
                Common.FeedType = frm.FeedType
                createUndoRecord = frm.CreateUndo

            End Using

            ' When the dialog asks for an undo record, the after-state is saved as the next
            ' action. For example, an entry at action 3 gets snapshot 4 before the dialog and
            ' snapshot 5 after it, leaving TotalActions at 5. Otherwise PerformUndo is called
            ' instead.
            If createUndoRecord Then

                If UseUndoAndRedoFeature = True Then

                    Dim ActiveWorkbookname As String = ExcelApp.ActiveWorkbook.Name
                    Dim ActiveSheetName As String = ExcelApp.ActiveSheet.Name
                    Dim LastIdentifierLoc As String = ExcelApp.ActiveCell.Address

                    '3. set hash table values
                    Dim CurrentUndoAction As UndoActionData
                    If UndoActions.ContainsKey(ActiveWorkbookname) Then
                        CurrentUndoAction = CType(UndoActions.Item(ActiveWorkbookname), UndoActionData)
                        CurrentUndoAction.WorkbookName = ActiveWorkbookname
                        CurrentUndoAction.WorksheetName = ActiveSheetName
                        CurrentUndoAction.LastIdentifierLoc = LastIdentifierLoc
                        CurrentUndoAction.TotalActions = CurrentUndoAction.CurrentActionNumber + 1
                        CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber + 1
                        UndoActions.Item(ActiveWorkbookname) = CurrentUndoAction
                    Else
                        CurrentUndoAction = New UndoActionData
                        CurrentUndoAction.WorkbookName = ActiveWorkbookname
                        CurrentUndoAction.WorksheetName = ActiveSheetName
                        CurrentUndoAction.LastIdentifierLoc = LastIdentifierLoc
                        CurrentUndoAction.TotalActions = CurrentUndoAction.TotalActions + 1
                        CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber + 1
                        ' Hashtable's Item setter adds the key when it is missing, so this works
                        ' for a new workbook as well.
                        UndoActions.Item(ActiveWorkbookname) = CurrentUndoAction
                    End If
                    SaveUndo(CurrentUndoAction.WorkbookName, CurrentUndoAction.WorksheetName, CurrentUndoAction.CurrentActionNumber, CurrentUndoAction.LastIdentifierLoc)
                End If

            Else

                PerformUndo()

            End If


        Catch ex As Exception
            MessageBox.Show("ZenvaNix.InsertZenvaNixData: " & ex.Message, _
                            "Unable To Complete Request", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        Finally
            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault
        End Try


    End Sub

    Private Sub cmbtnAddressVerification_Click(ByVal sender As System.Object) _
        Handles cmbtnAddressVerification.Click
        PerformVerifyAddress()
    End Sub


#End Region

#Region " Undo Logic "

    ''' <summary>
    ''' Builds a fresh UndoActions table and starts with the undo feature off and its ribbon buttons
    ''' hidden, so the insert handler skips both snapshot blocks until the feature is turned on.
    ''' Session credentials are read from the registry in stored, encrypted form and are only
    ''' decrypted in DownloadDataFeeds.
    ''' </summary>
    Private Sub Startup()

        RegistryHelper.InitValues()
        UndoActions = New Hashtable
        ShowInstructionsAtStartup = CType(RegistryHelper.GetValue("ShowInstructionsAtStartup"), Boolean)
        If ShowInstructionsAtStartup Then

            Using frm As New frmInstallInstructions
                frm.ShowDialog()
                frm.Dispose()
            End Using

        End If
        UseUndoAndRedoFeature = False
        Common.SessionUsername = RegistryHelper.GetValue("Username")
        Common.SessionPassword = RegistryHelper.GetValue("Password")

        rbbUndo.Visible = False
        rbbRedo.Visible = False

        ExcelApp.Evaluate("JALRARENData")

    End Sub

    ''' <summary>
    ''' Decrypts the stored credentials with SystemPassCode and fetches the feed list into
    ''' Common.DataFeeds. On any exception it shows the error and returns False, leaving DataFeeds
    ''' unchanged, so a later insert click tries the download again.
    ''' </summary>
    Private Function DownloadDataFeeds() As Boolean
        ExcelApp.Cursor = Excel.XlMousePointer.xlWait
        Try

            Dim username As String = Common.DecryptString(Common.SessionUsername, SystemPassCode)
            Dim password As String = Common.DecryptString(Common.SessionPassword, SystemPassCode)

            '4. get results
            Dim service As New ZenvaNix.DataService.DataFeeds
            Common.DataFeeds = service.GetDataFeeds(username, password)
            DownloadDataFeeds = True

        Catch ex As Exception
            MessageBox.Show("ZenvaNix.DownloadDataFeeds: " & ex.Message, _
                            "Unable To Complete Request", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
            DownloadDataFeeds = False

        Finally
            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault
        End Try
    End Function

    ''' <summary>
    ''' Action 0 reopens the plain working copy. Any other number opens that snapshot, closes the
    ''' current workbook without saving, and saves the snapshot under the plain name. This puts the
    ''' open workbook back under the name UndoActions is keyed by. The last recorded identifier cell
    ''' is then selected again.
    ''' </summary>
    Private Sub ApplyUndo(ByVal ActiveWorkbookname As String, ByVal UndoActionNumber As Integer, ByVal LastIndexRefLoc As String)

        Try

            Dim ActiveSheetName As String = ExcelApp.ActiveSheet.name

            If UndoActionNumber = 0 Then

                ExcelApp.Workbooks.Open(StoragePath & ActiveWorkbookname)

            Else

                ExcelApp.Workbooks.Open(StoragePath & "ZenvaNixUndo_" & UndoActionNumber & "_" & ActiveWorkbookname)
                ExcelApp.Workbooks(ActiveWorkbookname).Close(False)
                ExcelApp.ActiveWorkbook.SaveAs(StoragePath & ActiveWorkbookname)

            End If

            ExcelApp.Range(LastIndexRefLoc).Select()

        Catch ex As Exception
            MessageBox.Show("ZenvaNix.ApplyUndo: " & ex.Message, _
                            "Unable To Complete Request", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)

        End Try

    End Sub

    ''' <summary>
    ''' Alerts and screen updating are off during the saves so that overwriting existing files
    ''' raises no prompt. The Finally block turns both back on even if a save fails.
    ''' </summary>
    Private Sub SaveUndo(ByVal ActiveWorkbookname As String, _
                         ByVal ActiveSheetName As String, _
                         ByVal UndoActionNumber As Integer, _
                         ByVal LastIndexRefLoc As String)

        ExcelApp.Cursor = Excel.XlMousePointer.xlWait
        ExcelApp.ScreenUpdating = False
        ExcelApp.DisplayAlerts = False

        Try

            ' The first SaveAs writes the snapshot, for example "ZenvaNixUndo_2_Book1.xls" for
            ' action 2. The second saves again under the plain name, so the open workbook is
            ' the plain copy in StoragePath and later edits never touch the snapshot.
            ExcelApp.ActiveWorkbook.SaveAs(StoragePath() & "ZenvaNixUndo_" & UndoActionNumber & "_" & ActiveWorkbookname)
            ExcelApp.ActiveWorkbook.SaveAs(StoragePath() & ActiveWorkbookname)

        Catch ex As Exception
            MessageBox.Show("ZenvaNix.ClearPreviousSessionData: " & ex.Message, _
                            "Unable To Complete Request", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        Finally
            ExcelApp.DisplayAlerts = True
            ExcelApp.ScreenUpdating = True
            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault
        End Try

    End Sub


#End Region

    ''' <summary>
    ''' Counts running processes named "EXCEL" and deletes the stored workbooks only when exactly
    ''' one is found. This avoids removing files another Excel instance may still be using.
    ''' </summary>
    Private Sub ClearPreviousSessionData()

        ExcelApp.Cursor = Excel.XlMousePointer.xlWait

        Try
            Dim RunningInstances As Integer = 0
            For Each clsProcess As Process In Process.GetProcesses
                If clsProcess.ProcessName = "EXCEL" Then
                    RunningInstances = RunningInstances + 1
                End If
            Next

            If RunningInstances = 1 Then
                ' Failures while deleting the files, such as no matching files, are ignored so
                ' that startup continues.
                Try
                    Kill(StoragePath & "*.xls")
                    Kill(StoragePath & "*.xlsx")
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            MessageBox.Show("ZenvaNix.ClearPreviousSessionData: " & ex.Message, _
                            "Unable To Complete Request", _
                            MessageBoxButtons.OK, _
                            MessageBoxIcon.Error)
        Finally
            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault
        End Try

    End Sub


End Class
