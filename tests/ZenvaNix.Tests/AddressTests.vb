''' <summary>
''' Address verification: Verify Address (frmVerifyAddress) and the worksheet function
''' JALRARENAddressVerification. From the ribbon or a formula they stop at the licence check; the
''' tests begin behind it.
''' </summary>
Public Class AddressTests
    Inherits HostTest

    ''' <summary>
    ''' Behind the licence check, as PerformVerifyAddress goes on: the dialog, filled in by fill.
    ''' </summary>
    Private Function Verify(range As String, fill As Action(Of Form), ParamArray fields() As String) As List(Of String)
        ' Verify opens the dialog with the session credentials, and its handler types the range,
        ' ticks each named field, runs fill and presses OK; the list of shown dialogs is returned.
        Using dialog As New frmVerifyAddress(Host.Application, Common.SessionUsername, Common.SessionPassword)
            Return Dialogs.Drive(Sub()
                                     dialog.ShowDialog()
                                     ' CreateUndo ends True exactly when fields were chosen, that
                                     ' is, when the run wrote to the sheet.
                                     Assert.Equal(fields.Length > 0, dialog.CreateUndo)
                                 End Sub,
                                 Sub(d)
                                     Dialogs.Find(Of TextBox)(d, "txtAddressRange").Text = range
                                     Dim list = Dialogs.Find(Of CheckedListBox)(d, "lstFields")
                                     For Each field In fields
                                         ' IndexOf needs the exact item text; a name that is not
                                         ' in the list gives -1, which SetItemChecked rejects with
                                         ' ArgumentOutOfRangeException.
                                         list.SetItemChecked(list.Items.IndexOf(field), True)
                                     Next
                                     ' fill is optional; Nothing skips it.
                                     fill?.Invoke(d)
                                     Dialogs.Press(d, "OK")
                                     ' With no field ticked, OK shows a message and leaves the
                                     ' dialog open, so Cancel is needed to close it.
                                     If fields.Length = 0 Then Dialogs.Press(d, "Cancel")
                                 End Sub)
        End Using
    End Function

    <Fact>
    Public Sub VerifyAddress_WritesTheChosenFieldsBesideTheAddresses()
        ' A heading row and three addresses in column A; the second one matches nothing.
        Start("ADDRESS", "100 Mount Pleasant Tpke, Randolph NJ 07869", "1 Nowhere Rd, Lost KS 00000", "233 S Wacker Dr Ste 9900, Chicago IL 60606")
        LogIn(User, Password)
        ' From the ribbon the command stops at the licence check, with no dialog.
        Assert.Empty(Dialogs.Drive(Sub() Host.Perform("cmbtnAddressVerification")))

        ' A valid run shows only the dialog itself, with no error message.
        Assert.Equal({"Verify Address"}, Verify("A2:A4", Nothing, "city", "9digit_zip", "address_out_street2"))

        ' The fields come in the list's order.
        Assert.Equal({"address_out_street2", "city", "9digit_zip"}, {Cell("B1"), Cell("C1"), Cell("D1")})
        ' An address with no second street line gets "N/A" there, and 9digit_zip joins zip and
        ' zip4 with a hyphen.
        Assert.Equal({"N/A", "RANDOLPH", "07869-4212"}, {Cell("B2"), Cell("C2"), Cell("D2")})
        Assert.Equal({"STE 9900", "CHICAGO", "60606-6306"}, {Cell("B4"), Cell("C4"), Cell("D4")})
        ' The unmatched address gives the same "No data found" text in every chosen column,
        ' quoting the address with its comma turned into a semicolon.
        Assert.All({"B3", "C3", "D3"}, Sub(address) Assert.StartsWith("No data found for '1 Nowhere Rd;Lost KS 00000'", Cell(address)))
    End Sub

    <Fact>
    Public Sub VerifyAddress_ReadsAddressesSplitOverFourColumns()
        ' The address is split over columns A to D, one tab-separated cell each.
        Start("STREET" & vbTab & "CITY" & vbTab & "STATE" & vbTab & "ZIP", "1600 Pennsylvania Ave NW" & vbTab & "Washington" & vbTab & "DC" & vbTab & "20500")
        LogIn(User, Password)

        ' optColumns makes the dialog read A2 with its next three cells as one address, so the
        ' result goes to E, the first column past them.
        Verify("A2", Sub(d) Dialogs.Find(Of RadioButton)(d, "optColumns").Checked = True, "county")

        Assert.Equal({"county", "DISTRICT OF COLUMBIA"}, {Cell("E1"), Cell("E2")})
    End Sub

    <Fact>
    Public Sub VerifyAddress_AsksForAnAddressRangeAndAField()
        Start("ADDRESS", "100 Mount Pleasant Tpke, Randolph NJ 07869")
        LogIn(User, Password)

        ' No field and a range that cannot be parsed: OK is refused and nothing is written.
        Dim shown = Verify("not a range", Nothing)

        Assert.Equal(2, shown.Count)
        Assert.StartsWith("Missing Required Data: ", shown(1))
        ' B2 stays empty.
        Assert.Equal("", Cell("B2"))
    End Sub

    <Fact>
    Public Sub VerifyAddress_PastThePlanLimit_TheNextRequestIsStopped()
        Dim rows = {"ADDRESS"}.Concat(Enumerable.Range(1, 21).Select(Function(i) i & " Elm St, Nowhere KS 00000")).ToArray()
        Start(rows)
        LogIn("trial@zenvanix.example", "Trial-Pass-2")

        Verify("A2:A22", Nothing, "zip")

        ' 21 requests against a limit of 20 leave 20 - 21 = -1 remaining.
        Assert.Equal(-1, Common.Total_Remaining)
        Dim message As String = Nothing
        ' IsPlanLimitReached returns True and passes the message back through its ByRef argument.
        Assert.True(Common.IsPlanLimitReached(False, message))
        Assert.Equal("Your data plan limit of 20 requests has been reached for this billing period.", message)
    End Sub

    <Fact>
    Public Sub JALRARENAddressVerification_MeetsTheLicenceCheck_OrRefusesAWideRange()
        ' Row 3 asks for one cell, and row 4 asks for the two-cell range A2:B2.
        Start("ADDRESS" & vbTab & "CITY",
              "100 Mount Pleasant Tpke, Randolph NJ 07869" & vbTab & "Randolph",
              "=JALRARENAddressVerification(""city"",A2)",
              "=JALRARENAddressVerification(""city"",A2:B2)")
        LogIn(User, Password)

        ' Finish returns the sheet's rows as evaluated lines, counted from 0, so index 2 is row 3
        ' and index 3 is row 4.
        Dim sheet = Host.Finish(Book)

        ' Even though the test is logged in, the single-cell formula answers with the credentials
        ' message.
        Assert.Equal("Your account credentials could not be loaded.", sheet(2))
        ' The two-cell range gets a different answer, "Invalid Input Range".
        Assert.Equal("Invalid Input Range", sheet(3))
    End Sub

    <Fact>
    Public Sub GetAddressField_MapsEachFieldToItsResultColumn()
        ' A direct service call; the street and the city line of one address are joined with a
        ' semicolon.
        Dim result = New ZenvaNix.DataService.Utilities().VerifyAddress(User, Password, {"233 S Wacker Dr Ste 9900;Chicago IL 60606"}, True)
        ' The results are in the second table, one row per address sent.
        Dim row = result.Tables(1).Rows(0)

        ' Most keys return one column; 9digit_zip joins zip and zip4, "60606" & "-" & "6306".
        Dim expected As New Dictionary(Of String, String) From {
            {"address_in", "233 S WACKER DR STE 9900"}, {"city/state/zip_in", "CHICAGO IL 60606"}, {"address_out_street", "233 S WACKER DR"},
            {"ADDRESS_OUT_STREET2", "STE 9900"}, {"city/state/zip_out", "CHICAGO IL 60606-6306"}, {"state", "IL"}, {"zip", "60606"}, {"zip4", "6306"},
            {"county_fips", "031"}, {"state_fips", "17"}, {"time_zone", "CST"}, {"dpbc", "99"}, {"congressional_district", "07"}, {"9digit_zip", "60606-6306"}}
        For Each pair In expected
            Assert.Equal(pair.Value, Udf("GetAddressField", pair.Key, row))
        Next
        ' A field name that matches nothing gives Nothing rather than an error.
        Assert.Null(Udf("GetAddressField", "no such field", row))
    End Sub

End Class
