' Handles the add-in's command actions in Excel: running the data request, verifying addresses,
' undo and redo, opening web pages, and showing the license, usage and settings dialogs. The two
' data commands pass the same gates in a fixed order: a registration check, a data feed download
' when none is loaded, then the account and plan-limit checks. When the undo feature is on, they
' record a numbered snapshot of the active workbook through SaveUndo. Undo state is kept in
' UndoActions, one record per workbook name. PerformUndo and PerformRedo move that record's
' CurrentActionNumber and call ApplyUndo. Each command routine shows a wait cursor, resets it in a
' Finally block, and reports errors in a message box labelled with a routine name.
#Region "Imports"

Imports System.Reflection
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Imports AddinExpress.MSO

Imports JALRAREN.Common
Imports JALRAREN.Data.Entities.ZipData
Imports ZenvaNix.DataService

#End Region

Partial Public Class AddinModule
    Inherits ADXAddinModule

#Region "Global Variables"

#End Region

#Region "ZenvaNix Category"

    ''' <summary>
    ''' Runs the data request for the list that starts at the active cell. Any failing check ends
    ''' the call. Because Exit Sub inside Try still runs Finally, the wait cursor is reset on every
    ''' exit. With undo on, a snapshot is recorded before Master runs so the change can later be
    ''' stepped back. With undo off, Master runs directly.
    ''' </summary>
    Private Sub ShowStreamerDialog()

        ExcelApp.Cursor = Excel.XlMousePointer.xlWait

        Try

            If CheckReg() = False Then
                Exit Sub
            End If

            ' Text is the cell's displayed text. A blank cell stops the request here, before any
            ' download or account check takes place.
            If ExcelApp.ActiveCell.Text = "" Then
                MsgBox("The selected cell must contain a valid data request index." & vbCrLf &
                    "Enter the data items you need (such as zip codes) in a column of the spreadsheet. Then position the cell pointer on the first item in the list.", MsgBoxStyle.Critical, "Missing Required Data")
                Exit Sub
            End If

            ' Feeds are downloaded only when Common.DataFeeds is Nothing. Earlier session data is
            ' cleared first, so nothing left from a previous session mixes with the new download.
            ' A failed download ends the command.
            If Common.DataFeeds Is Nothing Then
                ClearPreviousSessionData()
                If DownloadDataFeeds() = False Then
                    Exit Sub
                End If
            End If

            ' Both account checks run after the download. A True from either one ends the command
            ' without any message from this routine.
            If IsAccountDisabled() = True Then
                Exit Sub
            End If

            If IsPlanLimitReached() = True Then
                Exit Sub
            End If

            If Me.UseUndoAndRedoFeature = True Then

                ' SavingUndo is set to True only for the snapshot step and is cleared once the
                ' buttons have been updated.
                SavingUndo = True

                Dim xlsPosition As Integer
                ' InStr is 1-based and returns 0 when ".xls" is absent, as for a new workbook that
                ' has never been saved. Such a workbook is first saved into StoragePath under its
                ' own name, so it has a file before the snapshot is taken. Names ending in ".xlsx"
                ' also contain ".xls", so they skip this step. xlNoChange leaves the workbook's
                ' access mode as it was.
                xlsPosition = InStr(ExcelApp.ActiveWorkbook.Name, ".xls")
                If xlsPosition = 0 Then
                    ExcelApp.ActiveWorkbook.SaveAs(StoragePath & ExcelApp.ActiveWorkbook.Name, , , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                End If

                Dim WorkbookName As String, WorksheetName As String, LastIdentifierLoc As String

                WorkbookName = ExcelApp.ActiveWorkbook.Name
                WorksheetName = ExcelApp.ActiveSheet.Name
                ' This cell address is stored with the action and later handed to ApplyUndo on
                ' undo and redo.
                LastIdentifierLoc = ExcelApp.ActiveCell.Address

                Dim CurrentUndoAction As UndoActionData

                ' UndoActions keeps one record per workbook name. Each new action advances
                ' CurrentActionNumber by one and makes it the last action, so undone actions
                ' can no longer be redone.
                If UndoActions.ContainsKey(WorkbookName) Then

                    CurrentUndoAction = CType(UndoActions.Item(WorkbookName), UndoActionData)

                    CurrentUndoAction.WorkbookName = WorkbookName
                    CurrentUndoAction.WorksheetName = WorksheetName
                    CurrentUndoAction.LastIdentifierLoc = LastIdentifierLoc
                    ' Example: a record at action 2 with TotalActions 4 (two undos after four
                    ' actions) becomes 3 of 3. The Redo buttons are then hidden below.
                    CurrentUndoAction.TotalActions = CurrentUndoAction.CurrentActionNumber + 1
                    CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber + 1

                    ' Writing the record back under the same key keeps the dictionary correct
                    ' whether UndoActionData is a class or a structure.
                    UndoActions.Item(WorkbookName) = CurrentUndoAction

                Else

                    ' A workbook's first action starts from a fresh UndoActionData. Both counters
                    ' are raised by one from whatever the new object holds.
                    CurrentUndoAction = New UndoActionData

                    CurrentUndoAction.WorkbookName = WorkbookName
                    CurrentUndoAction.WorksheetName = WorksheetName
                    CurrentUndoAction.LastIdentifierLoc = LastIdentifierLoc
                    CurrentUndoAction.TotalActions = CurrentUndoAction.TotalActions + 1
                    CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber + 1

                    UndoActions.Add(WorkbookName, CurrentUndoAction)

                End If

                ' SaveUndo gets the workbook, sheet, cell address and the advanced action number.
                ' After an undo, the next action reuses the number just above the current one.
                SaveUndo(CurrentUndoAction.WorkbookName, CurrentUndoAction.WorksheetName, CurrentUndoAction.CurrentActionNumber, CurrentUndoAction.LastIdentifierLoc)

                Me.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber
                Me.LastIdentifierLoc = CurrentUndoAction.LastIdentifierLoc

                If Master(ZenvaNixActionType.Normal) = True Then

                End If

                ' Undo is offered while the action number is above zero. Redo is offered only
                ' while it is below TotalActions. Right after a new action the two numbers are
                ' equal, so Redo is hidden.
                If CurrentUndoAction.CurrentActionNumber = 0 Then
                    ShowHideUndoButtons(False)
                    ShowHideRedoButtons(False)
                Else
                    ShowHideUndoButtons(True)
                End If

                If CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.TotalActions Then
                    ShowHideRedoButtons(False)
                Else
                    ShowHideRedoButtons(True)
                End If

                SavingUndo = False

            Else
                If Master(ZenvaNixActionType.Normal) = True Then
                End If
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("ZenvaNix.ShowStreamerDialog: " & ex.Message, "Unable To Complete Request",
                                                 System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault
        End Try

    End Sub

    ''' <summary>
    ''' Opens the address verification dialog on the active workbook. With undo on, a snapshot is
    ''' recorded before the dialog opens, using the same counter steps as ShowStreamerDialog. After
    ''' the dialog closes, its CreateUndo value decides the outcome. True records one more numbered
    ''' action; False calls PerformUndo, which steps the counter back and applies that earlier
    ''' number.
    ''' </summary>
    Private Sub PerformVerifyAddress()

        ExcelApp.Cursor = Excel.XlMousePointer.xlWait

        Try

            If CheckReg() = False Then
                Exit Sub
            End If

            If Common.DataFeeds Is Nothing Then
                ClearPreviousSessionData()
                If DownloadDataFeeds() = False Then
                    Exit Sub
                End If
            End If

            If IsAccountDisabled() = True Then
                Exit Sub
            End If

            If IsPlanLimitReached() = True Then
                Exit Sub
            End If

            Dim xlsPosition As Integer

            ' This routine checks for a missing active cell, where ShowStreamerDialog checks for a
            ' blank one. Here the check runs after the account checks.
            If ExcelApp.ActiveCell Is Nothing Then
                System.Windows.Forms.MessageBox.Show("The selected cell must contain a valid data index.", "Missing Required Data",
                                                    System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Exit Sub
            End If

            ' LCase makes the match case-insensitive. Any value containing the word, such as
            ' "ERROR" or "Error: not found", is rejected before a snapshot is taken.
            If InStr(1, LCase(ExcelApp.ActiveCell.Value), "error") <> 0 Then
                System.Windows.Forms.MessageBox.Show("The selected cell must contain a valid data index.", "Missing Required Data",
                                                    System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
                Exit Sub
            End If

            If Me.UseUndoAndRedoFeature = True Then

                SavingUndo = True

                xlsPosition = InStr(ExcelApp.ActiveWorkbook.Name, ".xls")
                If xlsPosition = 0 Then
                    ' Same Save As step as in ShowStreamerDialog, for workbooks whose name lacks
                    ' ".xls".
                    ExcelApp.ActiveWorkbook.SaveAs(StoragePath & ExcelApp.ActiveWorkbook.Name, , , , , , Excel.XlSaveAsAccessMode.xlNoChange)
                End If

                Dim WorkbookName As String, WorksheetName As String, LastIdentifierLoc As String

                WorkbookName = ExcelApp.ActiveWorkbook.Name
                WorksheetName = ExcelApp.ActiveSheet.Name
                LastIdentifierLoc = ExcelApp.ActiveCell.Address

                Dim CurrentUndoAction As UndoActionData

                If UndoActions.ContainsKey(WorkbookName) Then

                    CurrentUndoAction = CType(UndoActions.Item(WorkbookName), UndoActionData)

                    CurrentUndoAction.WorkbookName = WorkbookName
                    CurrentUndoAction.WorksheetName = WorksheetName
                    CurrentUndoAction.LastIdentifierLoc = LastIdentifierLoc
                    CurrentUndoAction.TotalActions = CurrentUndoAction.CurrentActionNumber + 1
                    CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber + 1

                    UndoActions.Item(WorkbookName) = CurrentUndoAction
                Else
                    CurrentUndoAction = New UndoActionData

                    CurrentUndoAction.WorkbookName = WorkbookName
                    CurrentUndoAction.WorksheetName = WorksheetName
                    CurrentUndoAction.LastIdentifierLoc = LastIdentifierLoc
                    CurrentUndoAction.TotalActions = CurrentUndoAction.TotalActions + 1
                    CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber + 1

                    UndoActions.Add(WorkbookName, CurrentUndoAction)
                End If

                SaveUndo(CurrentUndoAction.WorkbookName, CurrentUndoAction.WorksheetName, CurrentUndoAction.CurrentActionNumber, CurrentUndoAction.LastIdentifierLoc)

                Me.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber
                Me.LastIdentifierLoc = CurrentUndoAction.LastIdentifierLoc

                If CurrentUndoAction.CurrentActionNumber = 0 Then
                    ShowHideUndoButtons(False)
                    ShowHideRedoButtons(False)
                Else
                    ShowHideUndoButtons(True)
                End If

                If CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.TotalActions Then
                    ShowHideRedoButtons(False)
                Else
                    ShowHideRedoButtons(True)
                End If

                SavingUndo = False

            End If

            ' CreateUndo is read inside the Using block, because the dialog is disposed when the
            ' block ends.
            Dim createUndoRecord As Boolean = False

            Using verifyAddressDialog As New frmVerifyAddress(ExcelApp, SessionUsername, SessionPassword)
                verifyAddressDialog.ShowDialog()
                createUndoRecord = verifyAddressDialog.CreateUndo
            End Using

            ' When CreateUndo is True and undo is on, the record is advanced a second time, so the
            ' dialog's result gets its own number. Example: the pre-dialog step takes the record
            ' from 3 to 4, and this step takes it from 4 to 5.
            If createUndoRecord = True Then
                If Me.UseUndoAndRedoFeature = True Then
                    Dim WorkbookName As String, WorksheetName As String, LastIdentifierLoc As String

                    WorkbookName = ExcelApp.ActiveWorkbook.Name
                    WorksheetName = ExcelApp.ActiveSheet.Name
                    LastIdentifierLoc = ExcelApp.ActiveCell.Address

                    Dim CurrentUndoAction As UndoActionData

                    If UndoActions.ContainsKey(WorkbookName) Then

                        CurrentUndoAction = CType(UndoActions.Item(WorkbookName), UndoActionData)

                        CurrentUndoAction.WorkbookName = WorkbookName
                        CurrentUndoAction.WorksheetName = WorksheetName
                        CurrentUndoAction.LastIdentifierLoc = LastIdentifierLoc
                        ' As before, TotalActions is cut back to the new number, which drops any
                        ' steps that could have been redone.
                        CurrentUndoAction.TotalActions = CurrentUndoAction.CurrentActionNumber + 1
                        CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber + 1

                        UndoActions.Item(WorkbookName) = CurrentUndoAction
                    Else
                        CurrentUndoAction = New UndoActionData

                        CurrentUndoAction.WorkbookName = WorkbookName
                        CurrentUndoAction.WorksheetName = WorksheetName
                        CurrentUndoAction.LastIdentifierLoc = LastIdentifierLoc
                        CurrentUndoAction.TotalActions = CurrentUndoAction.TotalActions + 1
                        CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber + 1

                        UndoActions.Item(WorkbookName) = CurrentUndoAction
                    End If

                    SaveUndo(CurrentUndoAction.WorkbookName, CurrentUndoAction.WorksheetName, CurrentUndoAction.CurrentActionNumber, CurrentUndoAction.LastIdentifierLoc)
                End If
            Else
                ' When CreateUndo is False, PerformUndo runs whether or not the undo feature is
                ' on. With no record for the workbook, it only deletes leftover undo files.
                PerformUndo()
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("ZenvaNix.AddressVerification: " & ex.Message, "Unable To Complete Request",
                                                 System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault
        End Try

    End Sub

    ''' <summary>
    ''' Steps the active workbook's record back one action and has ApplyUndo restore that numbered
    ''' state at the stored cell address. Screen updating and Excel alerts are turned off while it
    ''' works and turned back on in Finally, even if ApplyUndo fails. Example: a record at 3 of 5
    ''' moves to 2 of 5. Redo is shown, and Undo stays visible until the number reaches 0.
    ''' </summary>
    Private Sub PerformUndo()

        ExcelApp.Cursor = Excel.XlMousePointer.xlWait
        ExcelApp.ScreenUpdating = False
        ExcelApp.DisplayAlerts = False

        Try

            Dim WorkbookName As String, WorksheetName As String

            WorkbookName = ExcelApp.ActiveWorkbook.Name.ToString
            WorksheetName = ExcelApp.ActiveSheet.Name.ToString()

            If UndoActions.ContainsKey(WorkbookName) Then

                Dim CurrentUndoAction As UndoActionData
                CurrentUndoAction = CType(UndoActions.Item(WorkbookName), UndoActionData)

                ' The lowered number is stored before ApplyUndo runs. If ApplyUndo throws, the
                ' record is still one step back.
                CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber - 1
                UndoActions.Item(WorkbookName) = CurrentUndoAction

                ApplyUndo(WorkbookName, CurrentUndoAction.CurrentActionNumber, CurrentUndoAction.LastIdentifierLoc)
                ' Redo is shown unconditionally, because the step just left can be returned to.
                ShowHideRedoButtons(True)

                If CurrentUndoAction.CurrentActionNumber = 0 Then
                    ShowHideUndoButtons(False)
                Else
                    ShowHideUndoButtons(True)
                End If

            Else
                ' With no record for this workbook, its leftover ZenvaNixUndo_ copies in
                ' StoragePath are deleted. Any error from Kill, such as no matching file, is
                ' ignored.
                Try
                    Kill(StoragePath & "ZenvaNixUndo_" & WorkbookName & "_*.xls")
                    Kill(StoragePath & "ZenvaNixUndo_" & WorkbookName & "_*.xlsx")
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("ZenvaNix.PerformUndo: " & ex.Message, "Unable To Complete Request",
                                                 System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.ScreenUpdating = True
            ExcelApp.DisplayAlerts = True
            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors PerformUndo: moves the record forward one action and applies that number through
    ''' ApplyUndo. Example: 2 of 5 becomes 3 of 5 and both buttons stay visible. 4 of 5 becomes 5 of
    ''' 5, and Redo is hidden.
    ''' </summary>
    Private Sub PerformRedo()

        ExcelApp.Cursor = Excel.XlMousePointer.xlWait
        ExcelApp.ScreenUpdating = False
        ExcelApp.DisplayAlerts = False

        Try

            Dim WorkbookName As String, WorksheetName As String

            WorkbookName = ExcelApp.ActiveWorkbook.Name.ToString
            WorksheetName = ExcelApp.ActiveSheet.Name.ToString()

            If UndoActions.ContainsKey(WorkbookName) Then

                Dim CurrentUndoAction As UndoActionData
                CurrentUndoAction = CType(UndoActions.Item(WorkbookName), UndoActionData)

                CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.CurrentActionNumber + 1
                UndoActions.Item(WorkbookName) = CurrentUndoAction

                ApplyUndo(WorkbookName, CurrentUndoAction.CurrentActionNumber, CurrentUndoAction.LastIdentifierLoc)

                If CurrentUndoAction.CurrentActionNumber = 0 Then
                    ShowHideUndoButtons(False)
                Else
                    ShowHideUndoButtons(True)
                End If

                If CurrentUndoAction.CurrentActionNumber = CurrentUndoAction.TotalActions Then
                    ShowHideRedoButtons(False)
                Else
                    ShowHideRedoButtons(True)
                End If

            Else
                ' Same cleanup as in PerformUndo when the workbook has no record. Errors from Kill
                ' are ignored.
                Try
                    Kill(StoragePath & "ZenvaNixUndo_" & WorkbookName & "_*.xls")
                    Kill(StoragePath & "ZenvaNixUndo_" & WorkbookName & "_*.xlsx")
                Catch ex As Exception
                End Try
            End If

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("ZenvaNix.PerformRedo: " & ex.Message, "Unable To Complete Request",
                                                 System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.ScreenUpdating = True
            ExcelApp.DisplayAlerts = True
            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault
        End Try

    End Sub

    ''' <summary>
    ''' Opens the product web page through Process.Start, which uses the system's handler for the
    ''' address. A failure is reported in a message box rather than passed to the caller.
    ''' </summary>
    Private Sub OpenWebsite()

        ExcelApp.Cursor = Excel.XlMousePointer.xlWait

        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/ZenvaNix/")
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("ZenvaNix.OpenWebsite: " & ex.Message, "Unable To Complete Request",
                                                 System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault
        End Try

    End Sub

    ''' <summary>
    ''' Opens the help pages the same way as OpenWebsite.
    ''' </summary>
    Private Sub OpenHelp()

        ExcelApp.Cursor = Excel.XlMousePointer.xlWait

        Try
            System.Diagnostics.Process.Start("http://www.vendor.example/ZenvaNix/HELP/")
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("ZenvaNix.OpenHelp: " & ex.Message, "Unable To Complete Request",
                                                 System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault
        End Try

    End Sub

    ''' <summary>
    ''' The license dialog requires registration. LoadLicenseDetails fills the dialog before it is
    ''' shown modally, and Using disposes it afterwards.
    ''' </summary>
    Private Sub ShowLicense()

        ExcelApp.Cursor = Excel.XlMousePointer.xlWait

        Try

            If CheckReg() = False Then
                Exit Sub
            End If

            Using licenseDialog As New frmLicenseInformation
                licenseDialog.LoadLicenseDetails()
                licenseDialog.ShowDialog()
            End Using

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("ZenvaNix.ShowLicense: " & ex.Message, "Unable To Complete Request",
                                                 System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault
        End Try

    End Sub

    ''' <summary>
    ''' Same pattern for usage data: a registration check, then LoadUsageData, then the modal
    ''' dialog.
    ''' </summary>
    Private Sub ShowDataUsage()

        ExcelApp.Cursor = Excel.XlMousePointer.xlWait

        Try

            If CheckReg() = False Then
                Exit Sub
            End If

            Using usageDialog As New frmDataUsage
                usageDialog.LoadUsageData()
                usageDialog.ShowDialog()
            End Using

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("ZenvaNix.ShowLicense: " & ex.Message, "Unable To Complete Request",
                                                 System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault
        End Try

    End Sub

    ''' <summary>
    ''' Settings need no registration check. Only an OK result applies changes; Cancel or closing
    ''' the dialog leaves the current undo flag untouched.
    ''' </summary>
    Private Sub ShowSettings()

        ExcelApp.Cursor = Excel.XlMousePointer.xlWait

        Try

            Dim response As DialogResult

            Using settingsDialog As New frmSettings
                response = settingsDialog.ShowDialog

                If response = Windows.Forms.DialogResult.OK Then
                    ' The flag is re-read from the registry value UseUndoAndRedoFeature through
                    ' RegistryHelper, and CBool converts the stored value to a Boolean. The next
                    ' data command uses this flag to decide whether to take a snapshot.
                    Me.UseUndoAndRedoFeature = CBool(RegistryHelper.GetValue("UseUndoAndRedoFeature"))
                    ' When the dialog's CheckForUpdate is set, the update check runs through the
                    ' ADXAddinModule base class.
                    If settingsDialog.CheckForUpdate = True Then MyBase.CheckForUpdates()
                End If
            End Using

        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show("ZenvaNix.ShowSettings: " & ex.Message, "Unable To Complete Request",
                                                 System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
        Finally
            ExcelApp.Cursor = Excel.XlMousePointer.xlDefault
        End Try

    End Sub

#End Region

#Region "Show/Hide Buttons"

    ''' <summary>
    ''' Keeps the two Undo controls, rbbUndo and cmbtnUndo, visible or hidden together.
    ''' </summary>
    Private Sub ShowHideUndoButtons(ByVal Show As Boolean)

        rbbUndo.Visible = Show
        cmbtnUndo.Visible = Show

    End Sub

    ''' <summary>
    ''' Keeps the two Redo controls, rbbRedo and cmbtnRedo, visible or hidden together.
    ''' </summary>
    Private Sub ShowHideRedoButtons(ByVal Show As Boolean)

        rbbRedo.Visible = Show
        cmbtnRedo.Visible = Show

    End Sub

#End Region

End Class
