Imports System.Reflection
Imports Excel = Microsoft.Office.Interop.Excel

''' <summary>
''' The data request (ZenvaNix button: frmZenvaNix, Master, LoadData) with its undo and redo, Insert ZenvaNix Data
''' (frmInsertCFData) and the worksheet function JALRARENData. From the ribbon or a formula they
''' stop at the licence check; the tests begin behind it.
''' </summary>
Public Class DataRequestTests
    Inherits HostTest

    ''' <summary>
    ''' Choose presses the Separator button for this marker instead of looking up a field, which
    ''' yields a blank column in the output.
    ''' </summary>
    Private Const Separator As String = "-"

    ''' <summary>
    ''' Behind the licence check, as the ZenvaNix button goes on: the feeds are downloaded and
    ''' Master runs the dialog, which the handler fills in.
    ''' </summary>
    Private Function RunMaster(user As String, password As String, fill As Action(Of Form)) As List(Of String)
        ' The ribbon button opens no dialog because the licence check stops it, so the feed
        ' download and Master are then called directly, as the handler would continue.
        LogIn(user, password)
        Assert.Empty(Dialogs.Drive(Sub() Host.Perform("rbbZenvaNix")))
        ' DownloadDataFeeds must return True, or Master would have no feeds to offer.
        Assert.True(CBool(CallPrivate(Addin, "DownloadDataFeeds")))
        Return Master(fill)
    End Function

    ''' <summary>
    ''' Runs Master (a normal request) with its dialog filled in by fill.
    ''' </summary>
    Private Function Master(fill As Action(Of Form)) As List(Of String)
        ' ZenvaNixActionType is private, so it is looked up by reflection, and [Enum].ToObject
        ' builds its value 0 to pass to Master along with two empty strings.
        Dim actionType = GetType(AddinModule).GetNestedType("ZenvaNixActionType", BindingFlags.NonPublic)
        Return Dialogs.Drive(Sub() CallPrivate(Addin, "Master", [Enum].ToObject(actionType, 0), "", ""), fill)
    End Function

    ''' <summary>
    ''' Chooses the feed and its fields by display name (Separator adds a blank separator).
    ''' </summary>
    Private Shared Sub Choose(dialog As Form, feed As String, ParamArray fields() As String)
        ' The feed is selected before the fields are looked up in lstbAvailable, and lstbSelected
        ' is emptied so that only the fields given here end up chosen.
        Dialogs.Find(Of ComboBox)(dialog, "cboFeeds").SelectedItem = feed
        Dim available = Dialogs.Find(Of ListBox)(dialog, "lstbAvailable")
        Dialogs.Find(Of ListBox)(dialog, "lstbSelected").Items.Clear()
        For Each field In fields
            If field = Separator Then
                Dialogs.Press(dialog, "Separator")
            Else
                ' Clearing the selection makes Add > move only the field selected on the next
                ' line.
                available.ClearSelected()
                ' First throws InvalidOperationException when no field of the feed has that
                ' display name.
                available.SelectedItem = available.Items.Cast(Of ZenvaNixDataField).First(Function(f) f.FieldDisplayName = field)
                Dialogs.Press(dialog, "Add >")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads one format setting, named by a path such as "Font.Size", through a non-public
    ''' GetFormat method of the host's range object; unset formats come back as Nothing.
    ''' </summary>
    Private Function Format(address As String, name As String) As Object
        Return Host.Application.Range(address).GetType().GetMethod("GetFormat", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Host.Application.Range(address), {name})
    End Function

    <Fact>
    Public Sub ZenvaNix_FillsTheColumnsWithHeadingsFormattingAndBorders_AndKeepsTheFields()
        ' A heading and three ZIP+4 codes; the last one matches nothing.
        Start("ZIP", "07869-4212", "60606-6306", "99999-0000")
        ' Selecting A2 makes the dialog offer $A$2 as the first item's location.
        Host.Perform("A2")

        Dim shown = RunMaster(User, Password, Sub(dialog)
                                                  Assert.Equal("$A$2", Dialogs.Find(Of TextBox)(dialog, "txtFirstSymLoc").Text)
                                                  ' Street Name, a separator and ZIP Code go to
                                                  ' columns B, C and D.
                                                  Choose(dialog, "JALRARENZip4Data", "Street Name", Separator, "ZIP Code")
                                                  Dialogs.Press(dialog, "OK")
                                              End Sub)

        Assert.Equal({"ZenvaNix Data Request"}, shown)
        ' The separator leaves column C blank, heading included.
        Assert.Equal({"Street Name", "", "ZIP Code"}, {Cell("B1"), Cell("C1"), Cell("D1")})
        Assert.Equal({"MOUNT PLEASANT", "", "07869"}, {Cell("B2"), Cell("C2"), Cell("D2")})
        Assert.Equal({"WACKER", "", "60606"}, {Cell("B3"), Cell("C3"), Cell("D3")})
        ' An unmatched code puts the "No data found" text in the field column, and the separator
        ' column stays empty.
        Assert.Equal({"No data found for '99999-0000'", ""}, {Cell("B4"), Cell("C4")})
        ' The request's first cell is where it was, also after a batch shorter than 150.
        Assert.Equal(2, CInt(Member(Addin, "Row_sel")))
        ' Headings are bold, but the separator's heading gets no font style.
        Assert.Equal("Bold", Format("B1", "Font.FontStyle"))
        Assert.Null(Format("C1", "Font.FontStyle"))
        ' Data cells are set to font size 8.
        Assert.Equal(8, Format("D3", "Font.Size"))
        ' Borders(7) and Borders(8) are the left and top edges in Excel's XlBordersIndex, and
        ' -4138 is xlMedium.
        Assert.Equal(-4138, Format("B3", "Borders(7).Weight"))
        Assert.Equal(-4138, Format("D1", "Borders(8).Weight"))
        ' The separator column gets no border.
        Assert.Null(Format("C1", "Borders(7).Weight"))
        ' The last feed used is recorded in Common.FeedType.
        Assert.Equal("JALRARENZip4Data", Common.FeedType)

        ' The fields are kept per feed; a new session's dialog starts from them.
        Assert.Contains("|sname,", Common.DecryptString(RegistryHelper.GetValue("JALRARENZip4Data"), "ENCRYPTION_KEY_PLACEHOLDER"))
        ' A fresh dialog for the same feed loads the stored field list.
        Using dialog As New frmZenvaNix(Host.Application, Common.DataFeeds, "JALRARENZip4Data", Nothing)
            Dialogs.Drive(Sub() dialog.ShowDialog(),
                          Sub(d)
                              ' Display names map to field names (Street Name to sname, ZIP Code
                              ' to zip5), and the separator is stored as Common.BlankField in its
                              ' place.
                              Assert.Equal({"sname", Common.BlankField, "zip5"}, Dialogs.Find(Of ListBox)(d, "lstbSelected").Items.Cast(Of ZenvaNixDataField).Select(Function(f) f.FieldName))
                              Dialogs.Press(d, "Cancel")
                          End Sub)
            ' Cancel is reported through the dialog's Cancel property.
            Assert.True(dialog.Cancel)
        End Using
    End Sub

    <Fact>
    Public Sub UndoAndRedo_RestoreTheSheetAroundADataRequest()
        Start("ZIP", "07869-4212")
        ' The undo feature is switched on directly in the add-in's field, without going through
        ' the settings dialog.
        SetMember(Addin, "UseUndoAndRedoFeature", True)
        Host.Perform("A2")
        Dim book = Host.Application.ActiveWorkbook
        book.SaveAs(AppDomain.CurrentDomain.BaseDirectory & book.Name)

        ' Behind the licence check, as the ZenvaNix button goes on: a snapshot before the request,
        ' then the request, at whose end LoadData takes the snapshot after it.
        CType(Member(Addin, "UndoActions"), Hashtable)(book.Name) = New UndoActionData With {.WorkbookName = book.Name, .WorksheetName = "Sheet1", .LastIdentifierLoc = "$A$2", .TotalActions = 1, .CurrentActionNumber = 1}
        ' The UndoActionData entry under the workbook's name starts at action 1 of 1, and SaveUndo
        ' takes snapshot 1 of Sheet1 at $A$2 before the request.
        CallPrivate(Addin, "SaveUndo", book.Name, "Sheet1", 1, "$A$2")
        RunMaster(User, Password, Sub(dialog)
                                      Choose(dialog, "JALRARENZip4Data", "Street Name")
                                      Dialogs.Press(dialog, "OK")
                                  End Sub)
        ' Shows the undo buttons, as the click handler would after the request.
        CallPrivate(Addin, "ShowHideUndoButtons", True)
        Assert.Equal("MOUNT PLEASANT", Cell("B2"))

        ' Undo opens no dialog and brings back snapshot 1: the heading and the data are gone,
        ' while the ZIP code in A2 stays.
        Assert.Empty(Dialogs.Drive(Sub() Host.Perform("cmbtnUndo")))
        Assert.Equal({"", "", "07869-4212"}, {Cell("B1"), Cell("B2"), Cell("A2")})
        ' After an undo, redo becomes available.
        Assert.True(Control("rbbRedo").Visible)

        Host.Perform("rbbRedo")
        ' Redo restores the request's output, then hides redo, since nothing is left to redo, and
        ' shows undo again.
        Assert.Equal({"Street Name", "MOUNT PLEASANT"}, {Cell("B1"), Cell("B2")})
        Assert.False(Control("cmbtnRedo").Visible)
        Assert.True(Control("cmbtnUndo").Visible)

        ' After the second undo, with only one request recorded, the sheet is still at the first
        ' snapshot and undo is hidden.
        Host.Perform("rbbUndo")
        Host.Perform("rbbUndo")
        Assert.Equal("", Cell("B2"))
        Assert.False(Control("rbbUndo").Visible)
        ' Restoring leaves one workbook open, still the original one.
        Assert.Equal(book.Name, Host.Application.ActiveWorkbook.Name)
        Assert.Equal(1, Host.Application.Workbooks.Count)

        ' A new request after the undos drops what they undid: nothing is left to redo.
        Host.Perform("A2")
        ' Master is called straight away, since the feeds are already downloaded; the dialog
        ' starts from the kept fields, so OK alone repeats the request.
        Master(Sub(dialog) Dialogs.Press(dialog, "OK"))
        Dim undo = CType(CType(Member(Addin, "UndoActions"), Hashtable)(book.Name), UndoActionData)
        ' Both counts fall back to 1, dropping the undone steps.
        Assert.Equal(1, undo.CurrentActionNumber)
        Assert.Equal(1, undo.TotalActions)
    End Sub

    <Fact>
    Public Sub ZenvaNix_RowsLayout_PutsTheFieldsBelowTheItems()
        ' The items run across row 1, from B1 to C1.
        Start("ZIP" & vbTab & "07869-4212" & vbTab & "60606-6306")
        Host.Perform("B1")

        RunMaster(User, Password, Sub(dialog)
                                      Choose(dialog, "JALRARENZip4Data", "Street Name", "ZIP Code")
                                      ' optInRows puts the fields in rows under the items instead
                                      ' of in columns beside them.
                                      Dialogs.Find(Of RadioButton)(dialog, "optInRows").Checked = True
                                      Dialogs.Press(dialog, "OK")
                                  End Sub)

        ' The headings go in column A, and each field fills the row below the items.
        Assert.Equal({"Street Name", "MOUNT PLEASANT", "WACKER"}, {Cell("A2"), Cell("B2"), Cell("C2")})
        Assert.Equal({"ZIP Code", "07869", "60606"}, {Cell("A3"), Cell("B3"), Cell("C3")})
        ' Col_sel holds 2, column B, where the first item was.
        Assert.Equal(2, CInt(Member(Addin, "Col_sel")))
    End Sub

    <Fact>
    Public Sub ZenvaNix_PlacesTheDataPastExistingData_UnlessOverwriteIsChosen()
        ' B2 already holds data beside the first item.
        Start("ZIP", "07869-4212" & vbTab & "keep me", "60606-6306")
        Host.Perform("A2")

        RunMaster(User, Password, Sub(dialog)
                                      Choose(dialog, "JALRARENZip4Data", "Street Name")
                                      Dialogs.Press(dialog, "OK")
                                  End Sub)

        ' Column B is skipped because of the existing data, so the output starts in C, and B1
        ' stays empty.
        Assert.Equal({"keep me", "", "Street Name", "MOUNT PLEASANT", "WACKER"}, {Cell("B2"), Cell("B1"), Cell("C1"), Cell("C2"), Cell("C3")})

        Host.Perform("A2")
        Master(Sub(dialog)
                   ' Overwrite puts the kept field back into B, replacing the existing data.
                   Dialogs.Find(Of RadioButton)(dialog, "optRangeOverride").Checked = True
                   Dialogs.Press(dialog, "OK")
               End Sub)
        Assert.Equal({"Street Name", "MOUNT PLEASANT", "WACKER"}, {Cell("B1"), Cell("B2"), Cell("B3")})
    End Sub

    <Fact>
    Public Sub ZenvaNix_SendsBatchesOf150_AndMarksWhatIsPastThePlanLimit()
        ' 330 codes, Z0001 to Z0330, none of which has data.
        Dim rows = {"ZIP"}.Concat(Enumerable.Range(1, 330).Select(Function(i) "Z" & i.ToString("0000"))).ToArray()
        Start(rows)
        Host.Perform("A2")

        ' This account's plan limit is 20.
        RunMaster("trial@zenvanix.example", "Trial-Pass-2", Sub(dialog)
                                                              Choose(dialog, "JALRARENZip4Data", "Street Name")
                                                              Dialogs.Press(dialog, "OK")
                                                          End Sub)

        Assert.Equal("No data found for 'Z0001'", Cell("B2"))
        ' Row 151 holds item 150, the last of the first batch of 150.
        Assert.Equal("No data found for 'Z0150'", Cell("B151"))
        ' From row 152, item 151, onward every cell carries the limit message.
        Assert.Equal("Your calculation limit of 20 has been exceeded.", Cell("B152"))
        Assert.Equal("Your calculation limit of 20 has been exceeded.", Cell("B331"))
        ' Two batches of 150 are counted, 300 in all, which leaves 20 - 300 = -280.
        Assert.Equal(300, Common.Total_Used)
        Assert.Equal(-280, Common.Total_Remaining)
    End Sub

    <Fact>
    Public Sub ZenvaNix_Cancelled_LeavesTheSheet()
        Start("ZIP", "07869-4212")
        Host.Perform("A2")

        ' Cancel writes nothing to the sheet.
        RunMaster(User, Password, Sub(dialog) Dialogs.Press(dialog, "Cancel"))

        Assert.Equal("", Cell("B2"))
        Assert.Equal("", Cell("B1"))
    End Sub

    <Fact>
    Public Sub ZenvaNix_AsksForAValidAddressAndAField()
        Start("ZIP", "07869-4212")
        Host.Perform("A2")

        ' First OK with no field gives the field message, then OK with a bad address gives the
        ' address message, and Cancel closes the dialog; shown lists them in that order.
        Dim shown = RunMaster(User, Password, Sub(dialog)
                                                  Dialogs.Find(Of ListBox)(dialog, "lstbSelected").Items.Clear()
                                                  Dialogs.Press(dialog, "OK")
                                                  Dialogs.Find(Of TextBox)(dialog, "txtFirstSymLoc").Text = "not a cell"
                                                  Dialogs.Press(dialog, "OK")
                                                  Dialogs.Press(dialog, "Cancel")
                                              End Sub)

        Assert.Equal({"ZenvaNix Data Request", "No Field Selected: Please select at least one field.", "Invalid Cell Address: The first data item must be a cell address, such as A2."}, shown)
    End Sub

    <Fact>
    Public Sub InsertZenvaNixData_WritesTheFormula_WhichMeetsTheLicenceCheck()
        Start("ZIP", "07869-4212")
        ' The session must exist before the dialog is built, because it is given Common's session
        ' credentials.
        LogIn(User, Password)
        Host.Perform("B2")
        ' The command stops at the licence check, with no dialog.
        Assert.Empty(Dialogs.Drive(Sub() Host.Perform("cmbtnInsertZenvaNixData")))

        ' Behind the licence check, as the click handler goes on.
        Using dialog As New frmInsertCFData(Host.Application, Common.SessionUsername, Common.SessionPassword, Nothing)
            ' A99999999 lies past the sheet's last row, so OK is refused with a Missing Required
            ' Data message; $A$2 is then accepted.
            Dim shown = Dialogs.Drive(Sub() dialog.ShowDialog(),
                                      Sub(d)
                                          Dialogs.Find(Of ComboBox)(d, "cboFeeds").SelectedItem = "JALRARENZip4Data"
                                          Dialogs.Find(Of ComboBox)(d, "cboFields").SelectedItem = "Street Name"
                                          Dialogs.Find(Of TextBox)(d, "txtDataRange").Text = "A99999999"
                                          Dialogs.Press(d, "OK")
                                          Dialogs.Find(Of TextBox)(d, "txtDataRange").Text = "$A$2"
                                          Dialogs.Press(d, "OK")
                                      End Sub)
            Assert.Equal(2, shown.Count)
            Assert.StartsWith("Missing Required Data: ", shown(1))
            ' A successful OK sets CreateUndo and keeps the chosen feed.
            Assert.True(dialog.CreateUndo)
            Assert.Equal("JALRARENZip4Data", dialog.FeedType)
        End Using

        ' The formula goes into the selected cell B2 and refers to A2 without the dollar signs
        ' typed in the dialog.
        Assert.Equal("=JALRARENData(""JALRARENZip4Data"",""Street Name"",A2)", Host.Application.Range("B2").Formula)
        ' Evaluated, the formula answers with the credentials message.
        Assert.Equal("Your account credentials could not be loaded.", Cell("B2"))
    End Sub

    <Fact>
    Public Sub JALRARENData_MeetsTheLicenceCheck_FromTheStart()
        Start("ZIP", "07869-4212", "=JALRARENData(""JALRARENZip4Data"",""Street Name"",A2)")
        ' Index 2 of the evaluated lines is row 3, the formula.
        Assert.Equal("Your account credentials could not be loaded.", Host.Finish(Book)(2))

        LogIn(User, Password)
        ' Logging in does not change the formula's answer.
        Assert.Equal("Your account credentials could not be loaded.", Host.Finish(Book)(2))
        ' The book file itself still holds the formula text in row 3.
        Assert.Equal("=JALRARENData(""JALRARENZip4Data"",""Street Name"",A2)", IO.File.ReadAllLines(Book)(2))
    End Sub

    <Fact>
    Public Sub JALRARENData_BehindTheCheck_MapsTheFieldAndFetchesSinglePointsAndRanges()
        Start("ZIP")
        LogIn(User, Password)

        ' The feeds are downloaded with the decrypted session credentials.
        Assert.Equal("sname", Common.GetDBFieldName("Street Name"))
        Assert.Equal("", Common.GetDBFieldName("No Such Field"))

        ' Udf calls GetDataField with feed, comma-joined points, field name and True, and gets
        ' back one string per point.
        Assert.Equal({"OTTAWA"}, CType(Udf("GetDataField", "JALRARENCanadianData", "K1A 0B1", "cityname", True), String()))
        ' The trailing comma adds an empty third point, answered "N/A": three points in, three
        ' strings out.
        Dim range = CType(Udf("GetDataField", "JALRARENZip4Data", "60606-6306,07869-4212,", "sname", True), String())
        Assert.Equal({"WACKER", "MOUNT PLEASANT", "N/A"}, range)
        ' This account's plan limit is 10000.
        Assert.Equal(10000, Common.DataPlan_Limit)
        Dim used = Common.Total_Used

        ' Points already fetched come from the cache and leave the usage as it was.
        Assert.Equal({"111893401"}, CType(Udf("GetDataField", "JALRARENTigerData", "60606-6306", "tlid", True), String()))
        ' The first Tiger call counts one request; the repeat comes from the cache, so the total
        ' rises by exactly 1.
        Assert.Equal({"111893401"}, CType(Udf("GetDataField", "JALRARENTigerData", "60606-6306", "tlid", True), String()))
        Assert.Equal(used + 1, Common.Total_Used)

        ' Past 1000 points the rest goes in another call, each point once.
        Dim many = CType(Udf("GetDataField", "JALRARENZip4Data", String.Join(",", Enumerable.Repeat("60606-6306", 1000)) & ",07869-4212", "sname", True), String())
        ' The result keeps one entry per input point, repeats included: 1000 + 1 = 1001, with the
        ' extra point at index 1000.
        Assert.Equal(1001, many.Length)
        Assert.Equal("MOUNT PLEASANT", many(1000))

        ' A failed call is handed on, for the worksheet function to show.
        Assert.Throws(Of TargetInvocationException)(Function() Udf("GetDataField", "NoSuchFeed", "60606-6306", "sname", True))
    End Sub

    <Fact>
    Public Sub NumToLetter_NamesTheColumnsAsExcelDoes()
        ' Columns are counted in base 26 with no zero digit: 27 is AA, 702 = 26 × 26 + 26 is ZZ,
        ' and 703 is AAA.
        Assert.Equal({"Z", "AA", "AZ", "ZZ", "AAA"}, {26, 27, 52, 702, 703}.Select(Function(column) Common.NumToLetter(column)))
    End Sub

End Class
