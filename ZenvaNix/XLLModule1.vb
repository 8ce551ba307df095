' Adds two Excel worksheet functions through an Add-in Express XLL module. Each function passes a
' chain of account checks, sends the worksheet values in batches to a remote data service, and
' returns a single-column array with one result or message per input row. JALRARENData looks up
' one named field from one of three data feeds through GetDataField. JALRARENAddressVerification
' standardises addresses and picks a field from each result row through GetAddressField. Both
' functions share the session credentials and the plan counters DataPlan_Limit, Total_Used and
' Total_Remaining, which every non-cached reply overwrites. Each function also keeps its own count
' of single-cell calls, which an array call resets.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms
Imports AddinExpress.MSO
Imports JALRAREN.Common.Extensions

''' <summary>
''' COM visibility lets the ComRegisterFunction and ComUnregisterFunction methods below run when the
''' assembly is registered or unregistered with COM.
''' </summary>
<ComVisible(True)> _
Public Class XLLModule1
    Inherits ADXXLLModule

#Region "Add-in Express automatic code"

    ' Required by Add-in Express - do not modify
    ' the methods within this region

    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        AddinName = "ZenvaNixUDFs"
    End Sub

    ''' <summary>
    ''' The container is created on the first call, and every later call returns that same instance.
    ''' </summary>
    Public Overrides Function GetContainer() As System.ComponentModel.IContainer
        If components Is Nothing Then _
            components = New System.ComponentModel.Container
        Return components
    End Function

    ''' <summary>
    ''' COM registration calls this with the type being registered, and the base class helper does
    ''' the XLL registration for it.
    ''' </summary>
    <ComRegisterFunction()> _
    Public Shared Sub RegisterXLL(ByVal t As Type)
        ADXXLLModule.RegisterXLLInternal(t)
    End Sub

    ''' <summary>
    ''' Mirrors RegisterXLL and hands the type to the base class helper when COM unregistration
    ''' runs.
    ''' </summary>
    <ComUnregisterFunction()> _
    Public Shared Sub UnregisterXLL(ByVal t As Type)
        ADXXLLModule.UnregisterXLLInternal(t)
    End Sub

    ''' <summary>
    ''' InitializeComponent runs after the base constructor, so AddinName is set before the module
    ''' is used.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        ' This call is required by the Component Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shadows the base property so callers get the running module typed as XLLModule1. DirectCast
    ''' throws InvalidCastException if the running instance is some other module type.
    ''' </summary>
    Public Shared Shadows ReadOnly Property CurrentInstance() As XLLModule1
        Get
            Return DirectCast(ADXXLLModule.CurrentInstance, XLLModule1)
        End Get
    End Property

#End Region

    ' This container holds UDF definitions in a way that's compatible with Add-in Express
    Friend Class XLLContainer

        ''' <summary>
        ''' Gives the nested worksheet functions the same typed cast of the running module instance.
        ''' </summary>
        Friend Shared ReadOnly Shadows Property _Module() As XLLModule1
            Get
                Return DirectCast(ADXXLLModule.CurrentInstance, XLLModule1)
            End Get
        End Property

#Region "User-defined functions"

        ''' <summary>
        ''' Cap on the single-cell call counters. Once a counter reaches 1000, a call that yields
        ''' one value returns a message instead of data until an array call resets the counter to
        ''' zero.
        ''' </summary>
        Private Const SingleArrayDataPointLimit As Integer = 1000

        ''' <summary>
        ''' Returns one row per input cell. A String or Double argument is looked up as one value. A
        ''' range arrives as Object(,), and its first column is sent to GetDataField in
        ''' comma-terminated batches of 150. GetDataField refreshes the shared plan counters, which
        ''' this method checks after each fetch. Account and credential failures come back as a
        ''' one-cell message. Plan-limit and download failures come back in vData instead of
        ''' vDataReturn.
        ''' </summary>
        Public Shared Function JALRARENData(ByVal FeedType As String, ByVal Field As String, ByVal Num_range As Object) As Object(,)

            Dim strDataPoints As String = String.Empty
            Dim vData(,) As Object = Nothing
            Dim vDataReturn(,) As Object
            Dim lArrayLength As Long = 1, lTotal As Long, ix As Long, jx As Long, iBatchSize As Integer = 1, lNextRow As Long

            ' A single worksheet value arrives as String or Double. Anything else is treated as a
            ' range array below, and lArrayLength = 0 selects the single-value path.
            If TypeOf (Num_range) Is String Or TypeOf (Num_range) Is Double Then
                lArrayLength = 0
            End If

            ' Both arrays start as one cell, so every early return has a slot for its message.
            ReDim vData(0, 0)
            ReDim vDataReturn(0, 0)

            Try
                ' Or does not short-circuit. If either credential is Nothing, the .Length call
                ' throws, and the Catch returns the same message.
                If SessionUsername.Length = 0 Or SessionPassword.Length = 0 Then
                    vData(0, 0) = "Your account credentials could not be loaded."
                    Return vData
                End If
            Catch ex As Exception
                vData(0, 0) = "Your account credentials could not be loaded."
                Return vData
            End Try

            ' The checks run in order (registration, trial, disabled account, plan limit), and the
            ' first one that fails decides the message.
            If Not CheckReg() Then
                vData(0, 0) = "Your account credentials could not be loaded."
                Return vData
            End If

            If IsTrialPeriodExpired Then
                vData(0, 0) = "Your account trial period ended."
                Return vData
            End If

            Dim DisableCheck As String = String.Empty
            ' The text left in DisableCheck after the call is what the cell shows.
            If IsAccountDisabled(False, DisableCheck) Then
                vData(0, 0) = DisableCheck
                Return vData
            End If

            Dim PlanLimitCheck As String = String.Empty
            ' As with the disabled check, the cell shows whatever message is left in
            ' PlanLimitCheck.
            If IsPlanLimitReached(False, PlanLimitCheck) Then
                vData(0, 0) = PlanLimitCheck
                Return vData
            End If

            ' The worksheet field name is mapped here. GetDataField then matches the mapped name
            ' against the service's column names, ignoring case.
            Dim strField As String = GetDBFieldName(Field)

            If lArrayLength = 0 Then
                Try
                    ' Under Option Strict Off, a Double converts implicitly to its string form
                    ' here.
                    strDataPoints = Num_range
                    ReDim vData(0, 0)
                    ReDim vDataReturn(0, 0)

                    Dim ZipDataArray() As String = GetDataField(FeedType, strDataPoints, strField, True)

                    ' GetDataField has just refreshed Total_Used and DataPlan_Limit. Any usage
                    ' above the limit, even by one, replaces the result with the limit message.
                    If Total_Used - DataPlan_Limit > 0 Then
                        vData(0, 0) = "Your calculation limit of " & DataPlan_Limit & " has been exceeded."
                        Return vData
                    End If

                    ' The check runs after the fetch, so the request has already been made.
                    ' Example: after 1000 single-value calls with no array call in between, the
                    ' counter is 1000, and the next single-value call returns this message.
                    If DSingleArrayDataPointCount >= SingleArrayDataPointLimit And ZipDataArray.Length = 1 Then
                        vData(0, 0) = "Please use formula arrays to return large data sets rather than single formulas."
                        Return vData
                    End If

                    ' Any call that yields several values resets the single-value counter, so
                    ' array formulas lift the cap.
                    If ZipDataArray.Length > 1 Then
                        'reset count of single data point calls in current calculation cycle
                        DSingleArrayDataPointCount = 0
                    End If

                    'set single value
                    If ZipDataArray.Length = 1 Then
                        DSingleArrayDataPointCount = DSingleArrayDataPointCount + 1

                        ' The raw Field argument is compared case-sensitively with "Zip5", not the
                        ' mapped strField. Only that exact spelling goes through FormatZip.
                        If Field = "Zip5" Then
                            vDataReturn(0, 0) = FormatZip(ZipDataArray(0))
                        Else
                            vDataReturn(0, 0) = ZipDataArray(0)
                        End If

                    Else
                        'set array values
                        ReDim vDataReturn(UBound(ZipDataArray), 0)
                        For ix = 0 To UBound(ZipDataArray)
                            If Field = "Zip5" Then
                                vDataReturn(ix, 0) = FormatZip(ZipDataArray(ix))
                            Else
                                vDataReturn(ix, 0) = ZipDataArray(ix)
                            End If
                        Next
                    End If


                Catch ex As Exception
                    vData(0, 0) = "Could not download data from server: " & ex.Message
                    Return vData
                End Try

            Else
                'Handle array of input pointers
                Try
                    ' Each service round trip carries up to 150 cells. Example: 320 cells give
                    ' lTotal = 3, covering rows 0–149, 150–299 and 300–319.
                    iBatchSize = 150
                    ' DirectCast throws if the argument is not Object(,). The outer Catch then
                    ' reports it as a download error.
                    Dim zarray(,) As Object = DirectCast(Num_range, Object(,))
                    ' Length counts every cell of the range, while only column 0 is read below.
                    ReDim vData(zarray.Length - 1, 0)
                    ReDim vDataReturn(zarray.Length - 1, 0)
                    lTotal = Math.Ceiling(CDbl(zarray.Length) / CDbl(iBatchSize))
                    For ix = 0 To lTotal - 1
                        strDataPoints = String.Empty

                        Try
                            ' Builds a comma-terminated list such as "a,b,c,". An out-of-range
                            ' read or a failed concatenation ends the call with "Invalid Input
                            ' Range".
                            For jx = ix * iBatchSize To Math.Min(zarray.Length - 1, ((ix + 1) * iBatchSize) - 1)
                                strDataPoints += zarray(jx, 0) & ","
                            Next
                        Catch ex As Exception
                            vData(0, 0) = "Invalid Input Range"
                            Return vData
                        End Try

                        ' The batch's text goes out as one request. The results come back in order
                        ' as one flat array.
                        Dim ZipDataArray() As String = GetDataField(FeedType, strDataPoints, strField, True)

                        ' Overrun of up to one batch is tolerated here. Example: with a limit of
                        ' 1000 and 1200 used, 200 > 150, so every row gets the limit message.
                        If Total_Used - DataPlan_Limit > iBatchSize Then
                            For jx = 0 To zarray.Length - 1
                                vData(jx, 0) = "Your calculation limit of " & DataPlan_Limit & " has been exceeded."
                            Next
                            Return vData
                        End If

                        'Put results into appropriate place in the output array
                        For jx = 0 To UBound(ZipDataArray) - 1
                            ' Batch ix writes rows starting at ix * 150. For example, result 3 of
                            ' batch 2 lands in row 303.
                            If Field = "Zip5" Then
                                vDataReturn(ix * iBatchSize + jx, 0) = FormatZip(ZipDataArray(jx))
                            Else
                                vDataReturn(ix * iBatchSize + jx, 0) = ZipDataArray(jx)
                            End If
                        Next

                        ' After the For loop ends, jx is one past its upper bound. lNextRow is
                        ' therefore the first output row this batch did not write, and the limit
                        ' message below starts from it.
                        lNextRow = ix * iBatchSize + jx

                        ' Any overrun after a batch stops the remaining batches. Rows from
                        ' lNextRow to the end of vData get the limit message, and vData is
                        ' returned.
                        If Total_Used - DataPlan_Limit > 0 Then
                            For jx = lNextRow To zarray.Length - 1
                                vData(jx, 0) = "Your calculation limit of " & DataPlan_Limit & " has been exceeded."
                            Next

                            Return vData
                        End If

                    Next


                Catch ex As Exception
                    ' Any exception in the array path, including one rethrown by GetDataField,
                    ' puts the message in the first cell only.
                    vData(0, 0) = "Could not download data from server: " & ex.Message
                    Return vData
                End Try
            End If

            ' Reached only when no check or limit returned early.
            Return vDataReturn
        End Function

        ''' <summary>
        ''' Verifies addresses in batches of 200. It works in one of two modes. If all four optional
        ''' arguments are missing, each address text holds its own city, state and zip after a
        ''' comma. Otherwise the lines are built from the separate Address2, City, State and Zip
        ''' arguments. Every message fills every output row, except where it starts from lNextRow.
        ''' Each result row is reduced to the requested Field by GetAddressField, and blanks become
        ''' "N/A".
        ''' </summary>
        Public Shared Function JALRARENAddressVerification(ByVal Field As String, ByVal Address_Range As Object, Optional ByVal City_Range As Object = Nothing,
                                                      Optional ByVal State_range As Object = "", Optional ByVal Zip_range As Object = Nothing, Optional ByVal Address2_Range As Object = Nothing) As Object(,)

            Dim strDataPoints As String = String.Empty
            Dim vAddress(,) As Object = Nothing 'Array containing addresses
            Dim vData(,) As Object = Nothing
            Dim lTotal As Long, ix As Long, jx As Long, iBatchSize As Integer = 200, lNextRow As Long

            ' A single value is wrapped into a one-cell array, so both paths below can loop over
            ' vAddress.
            If TypeOf Address_Range Is String Or TypeOf Address_Range Is Double Then
                strDataPoints = Address_Range
                ReDim vAddress(0, 0)
                vAddress(0, 0) = strDataPoints
                ReDim vData(0, 0)
            Else
                'Handle converting Address line into Object() data
                Dim zarray(,) As Object = DirectCast(Address_Range, Object(,))
                ' The output has one row per input cell. Only column 0 is copied, and any failure
                ' fills every row with "Invalid Input Range".
                ReDim vAddress(zarray.Length - 1, 0)
                ReDim vData(zarray.Length - 1, 0)
                Try
                    For ix = 0 To zarray.Length - 1
                        vAddress(ix, 0) = zarray(ix, 0)
                    Next

                Catch ex As Exception
                    vAddress(0, 0) = "Invalid Input Range"
                    For ix = 0 To vAddress.Length - 1
                        vData(ix, 0) = "Invalid Input Range"
                    Next

                    Return vData
                End Try
            End If

            Try
                ' As in JALRARENData, a Nothing credential throws here. The Catch puts the message
                ' into vAddress(0, 0) and returns the address array.
                If SessionUsername.Length = 0 Or SessionPassword.Length = 0 Then
                    For ix = 0 To vAddress.Length - 1
                        vData(ix, 0) = "Your account credentials could not be loaded."
                    Next
                    Return vData
                End If
            Catch ex As Exception
                vAddress(0, 0) = "Your account credentials could not be loaded."
                Return vAddress

            End Try

            ' This uses SingleArrayDataPointCount, a separate counter from JALRARENData's
            ' DSingleArrayDataPointCount. The check runs before the registration checks, so a
            ' single-cell call past the cap gets this message even when other checks would also
            ' fail.
            If SingleArrayDataPointCount >= SingleArrayDataPointLimit And vAddress.Length = 1 Then
                For ix = 0 To vAddress.Length - 1
                    vData(ix, 0) = "Please use formula arrays to return large data sets rather than single formulas."
                Next
                Return vData
            End If
            ' The remaining checks run in the same order as in JALRARENData, but each message is
            ' written to every output row.
            If Not CheckReg() Then
                For ix = 0 To vAddress.Length - 1
                    vData(ix, 0) = "Your account credentials could not be loaded."
                Next
                Return vData
            End If

            If IsTrialPeriodExpired Then
                For ix = 0 To vAddress.Length - 1
                    vData(ix, 0) = "Your account trial period ended."
                Next
                Return vData
            End If

            Dim DisableCheck As String = String.Empty
            If IsAccountDisabled(False, DisableCheck) Then
                For ix = 0 To vAddress.Length - 1
                    vData(ix, 0) = DisableCheck
                Next
                Return vData
            End If

            Dim PlanLimitCheck As String = String.Empty
            If IsPlanLimitReached(False, PlanLimitCheck) Then
                For ix = 0 To vAddress.Length - 1
                    vData(ix, 0) = PlanLimitCheck
                Next
                Return vData
            End If

            ' An array call resets the single-cell counter, just as JALRARENData does for its own
            ' counter.
            If vAddress.Length > 1 Then
                SingleArrayDataPointCount = 0
            End If

            'Figure out if we have an Address3 Range, or just Address 1  (City/State/Zip passed in strDataPoints)
            Try

                ' Is compares against Reflection.Missing.Value, so only arguments that really are
                ' omitted count. An explicit empty string for any of the four sends the call to
                ' the second mode.
                If City_Range Is Reflection.Missing.Value And State_range Is Reflection.Missing.Value And Zip_range Is Reflection.Missing.Value And Address2_Range Is Reflection.Missing.Value Then
                    'Do not populate arrays for City_Range, State_range, Zip_range, or Address2_Range

                    lTotal = Math.Ceiling(CDbl(vAddress.Length) / CDbl(iBatchSize))
                    ' Batch count rounds up. Example: 450 addresses give 3 batches of 200, 200 and
                    ' 50.
                    For ix = 0 To lTotal - 1
                        'reset | delimited string containing data pointer information

                        Dim sb As New StringBuilder

                        If vAddress.Length = 1 Then
                            ' A single address always makes exactly one batch, so the counter
                            ' rises once per single-cell call.
                            SingleArrayDataPointCount = SingleArrayDataPointCount + 1
                        End If

                        'Build | delimited text of data point information
                        For jx = ix * iBatchSize To Math.Min(vAddress.Length - 1, ((ix + 1) * iBatchSize) - 1)
                            ' The address is encoded once, before the comma is looked for, so
                            ' the split falls at the same place in the text that is sent.
                            Dim zaddress As String = vAddress(jx, 0)
                            zaddress = zaddress.NonAsciiEncode()

                            Dim index As Integer
                            ' InStr is 1-based and returns 0 when no comma is found.
                            index = InStr(1, zaddress, ",")
                            If index = 0 Then
                                ' Every semicolon is replaced before the split is taken at the
                                ' first separator. Example: "A;B;C" becomes "A,B,C" and is sent as
                                ' "A;B,C".
                                zaddress = zaddress.Replace(";", ",")
                                index = InStr(1, zaddress, ",")
                            End If

                            ' Example: "1 Main St, Springfield IL" gives "1 Main St; Springfield
                            ' IL|", with the leading space kept after the separator. Text with no
                            ' separator is sent on both sides, so "Springfield" gives
                            ' "Springfield;Springfield|".
                            If index > 0 Then
                                sb.Append(Left(zaddress, index - 1))
                                sb.Append(";")
                                sb.Append(Mid(zaddress, index + 1))
                                sb.Append("|")
                            Else
                                sb.Append(zaddress)
                                sb.Append(";")
                                sb.Append(zaddress)
                                sb.Append("|")
                            End If
                        Next

                        'Fetch ZIP data based upon Address line 1
                        Dim lines As String() = sb.ToString().Split(New Char() {"|"c})
                        ' Every address adds a line containing ";", so only the empty piece after
                        ' the final "|" is dropped. That keeps one line per address, in order,
                        ' which is what lets result row jx map back to output row ix * 200 + jx.
                        Dim lines_list As New List(Of String)()
                        For Each line As String In lines
                            If Not line.Length = 0 Then
                                lines_list.Add(line)
                            End If
                        Next
                        Dim service As ZenvaNix.DataService.Utilities = New ZenvaNix.DataService.Utilities()
                        ' The session credentials are decrypted with SystemPassCode for each
                        ' request.
                        Dim username As String = DecryptString(SessionUsername, SystemPassCode)
                        Dim password As String = DecryptString(SessionPassword, SystemPassCode)
                        ' The code reads usage figures from the first row of Tables(0) and expects
                        ' one row in Tables(1) for each line sent, in the same order.
                        Dim AddressData As DataSet = service.VerifyAddress(username, password, lines_list, False)

                        'Only update the DataPlanLimit stuff if the results were not grabbed out of the cache
                        If Not AddressData.Tables(0).Rows(0)("UsageRange") = "CACHED" Then
                            ' Unless the reply is marked CACHED, these shared counters are
                            ' overwritten. JALRARENData sees the new values too, because
                            ' GetDataField updates the same counters.
                            DataPlan_Limit = CLng(AddressData.Tables(0).Rows(0)("DataPlanLimit"))
                            Total_Used = CLng(AddressData.Tables(0).Rows(0)("TotalUsed"))
                            Total_Remaining = CLng(AddressData.Tables(0).Rows(0)("TotalRemaining"))
                            Common.IsSubscription = CBool(AddressData.Tables(0).Rows(0)("IsSubscription"))
                        End If

                        ' As in JALRARENData, overrun of up to one batch (here 200) is tolerated
                        ' before every row is replaced.
                        If (Total_Used - DataPlan_Limit) > iBatchSize Then
                            For jx = 0 To vAddress.Length - 1
                                vData(jx, 0) = "Your calculation limit of " & DataPlan_Limit & " has been exceeded."
                            Next
                            Return vData
                        End If

                        Dim intLastRowIndex As Integer
                        'Put results into appropriate place in the output array
                        If ix = lTotal - 1 Then
                            ' For the last batch this is the number of leftover rows minus one.
                            ' Example: with 450 addresses, 449 − 400 = 49, so rows 0–49 are
                            ' filled. Earlier batches use 199.
                            intLastRowIndex = vAddress.Length - 1 - ((lTotal - 1) * iBatchSize)
                        Else
                            intLastRowIndex = iBatchSize - 1
                        End If

                        For jx = 0 To intLastRowIndex
                            ' GetAddressField returns the service's error message when there is
                            ' one. A blank field becomes "N/A".
                            vData(ix * iBatchSize + jx, 0) = GetAddressField(Field, AddressData.Tables(1).Rows(jx))
                            If vData(ix * iBatchSize + jx, 0) = "" Then
                                vData(ix * iBatchSize + jx, 0) = "N/A"
                            End If
                        Next

                        ' After the loop, jx is one past intLastRowIndex, so lNextRow is
                        ' the first row not filled by this batch.
                        lNextRow = ix * iBatchSize + jx

                        ' Here the stop test uses Total_Remaining rather than Total_Used. Once
                        ' nothing remains, rows after this batch get the limit message.
                        If Total_Remaining <= 0 Then
                            For jx = lNextRow To vAddress.Length - 1
                                vData(jx, 0) = "Your calculation limit of " & DataPlan_Limit & " has been exceeded."
                            Next
                            Return vData
                        End If
                    Next

                Else
                    'Parse Address2_Range and populate vCity array if necessary
                    Dim vAddress2(,) As Object = Nothing
                    ' Each helper array has one slot per address row, so line jx can draw on all
                    ' four parts by the same index.
                    Dim vCity2(,) As Object = Nothing
                    Dim vState2(,) As Object = Nothing
                    Dim vZip52(,) As Object = Nothing

                    ReDim vAddress2(vAddress.Length - 1, 0)
                    ReDim vCity2(vAddress.Length - 1, 0)
                    ReDim vState2(vAddress.Length - 1, 0)
                    ReDim vZip52(vAddress.Length - 1, 0)

                    ' A scalar is copied to every row, and an omitted argument becomes "". For
                    ' example, a single "Apt 2" applies to every address.
                    If TypeOf Address2_Range Is String Or TypeOf Address2_Range Is Double Or Address2_Range Is Reflection.Missing.Value Then
                        If Address2_Range Is Reflection.Missing.Value Then
                            Address2_Range = ""
                        End If
                        'convert single parameter into Object() data
                        For ix = 0 To vAddress.Length - 1
                            vAddress2(ix, 0) = CStr(Address2_Range)
                        Next
                    Else
                        'Handle converting Address line 2 into Object() data
                        Dim zarray(,) As Object = DirectCast(Address2_Range, Object(,))

                        ' A range shorter than the address range throws when the loop indexes past
                        ' its end. Every row then gets the Address2 message.
                        Try
                            For ix = 0 To vAddress2.Length - 1
                                vAddress2(ix, 0) = zarray(ix, 0)
                            Next
                        Catch ex As Exception
                            For ix = 0 To vAddress.Length - 1
                                vData(ix, 0) = "Invalid Address2 Input Range"
                            Next
                            Return vData
                        End Try
                    End If

                    If TypeOf City_Range Is String Or TypeOf City_Range Is Double Or City_Range Is Reflection.Missing.Value Then
                        If City_Range Is Reflection.Missing.Value Then
                            City_Range = ""
                        End If
                        'convert single parameter into Object() data
                        For ix = 0 To vAddress.Length - 1
                            vCity2(ix, 0) = CStr(City_Range)
                        Next
                    Else
                        'Handle converting City into Object() data
                        Dim zarray(,) As Object = DirectCast(City_Range, Object(,))

                        ' The same column-0 copy rule applies to City, with its own failure
                        ' message.
                        Try
                            For ix = 0 To vCity2.Length - 1
                                vCity2(ix, 0) = zarray(ix, 0)
                            Next
                        Catch ex As Exception
                            For ix = 0 To vAddress.Length - 1
                                vData(ix, 0) = "Invalid City Input Range"
                            Next
                            Return vData
                        End Try
                    End If

                    If TypeOf State_range Is String Or TypeOf State_range Is Double Or State_range Is Reflection.Missing.Value Then
                        If State_range Is Reflection.Missing.Value Then
                            State_range = ""
                        End If
                        'convert single parameter into Object() data
                        For ix = 0 To vAddress.Length - 1
                            ' State is stored as given. The later & concatenation turns it into
                            ' text.
                            vState2(ix, 0) = State_range
                        Next
                    Else
                        'Handle converting State into Object() data
                        Dim zarray(,) As Object = DirectCast(State_range, Object(,))

                        Try
                            For ix = 0 To vState2.Length - 1
                                vState2(ix, 0) = zarray(ix, 0)
                            Next
                        Catch ex As Exception
                            For ix = 0 To vAddress.Length - 1
                                vData(ix, 0) = "Invalid State Input Range"
                            Next
                            Return vData
                        End Try
                    End If

                    If TypeOf Zip_range Is String Or TypeOf Zip_range Is Double Or Zip_range Is Reflection.Missing.Value Then
                        If Zip_range Is Reflection.Missing.Value Then
                            Zip_range = ""
                        End If
                        'convert single parameter into Object() data
                        For ix = 0 To vAddress.Length - 1
                            ' A single scalar zip goes through FormatZip. Cells taken from a zip
                            ' range below are stored as they come.
                            vZip52(ix, 0) = FormatZip(Zip_range.ToString)
                        Next
                    Else
                        'Handle converting Zip into Object() data
                        Dim zarray(,) As Object = DirectCast(Zip_range, Object(,))

                        Try
                            For ix = 0 To vZip52.Length - 1
                                ' Empty cells that arrive as Missing are sent as "".
                                If zarray(ix, 0) Is Reflection.Missing.Value Then
                                    vZip52(ix, 0) = ""
                                Else
                                    vZip52(ix, 0) = zarray(ix, 0)
                                End If
                            Next
                        Catch ex As Exception
                            For ix = 0 To vAddress.Length - 1
                                vData(ix, 0) = "Invalid Zip Code Range"
                            Next
                            Return vData
                        End Try
                    End If

                    lTotal = Math.Ceiling(CDbl(vAddress.Length) / CDbl(iBatchSize))
                    For ix = 0 To lTotal - 1
                        'reset | delimited string containing data pointer information

                        Dim sb As New StringBuilder

                        ' As in the first mode, a single address makes one batch, so this counts
                        ' one single-cell call.
                        If vAddress.Length = 1 Then
                            SingleArrayDataPointCount = SingleArrayDataPointCount + 1
                        End If

                        'Build | delimited text of data point information
                        For jx = ix * iBatchSize To Math.Min(vAddress.Length - 1, ((ix + 1) * iBatchSize) - 1)
                            ' Builds "address address2;city,state zip|". Example: "1 Main St",
                            ' "Apt 2", "Springfield", "IL" and "62701" give "1 Main St Apt
                            ' 2;Springfield,IL 62701|". An empty Address2 leaves a trailing space
                            ' before the semicolon.
                            sb.Append(vAddress(jx, 0))
                            sb.Append(" ")
                            sb.Append(vAddress2(jx, 0))
                            sb.Append(";")
                            sb.Append(vCity2(jx, 0) & "," & vState2(jx, 0) & " " & vZip52(jx, 0))

                            sb.Append("|")
                        Next

                        'Fetch ZIP data based upon Address line 1
                        ' Split the text into lines.
                        Dim lines As String() = sb.ToString().Split(New Char() {"|"c})

                        ' Create the new list.
                        Dim lines_list As New List(Of String)()

                        ' Add each line to the list.
                        For Each line As String In lines
                            If Not line.Length = 0 Then
                                lines_list.Add(line)
                            End If
                        Next
                        ' The request and the counter updates follow the same rules as in the
                        ' first mode.
                        Dim service As ZenvaNix.DataService.Utilities = New ZenvaNix.DataService.Utilities()
                        Dim username As String = DecryptString(SessionUsername, SystemPassCode)
                        Dim password As String = DecryptString(SessionPassword, SystemPassCode)
                        Dim AddressData As DataSet = service.VerifyAddress(username, password, lines_list, False)

                        'Only update the DataPlanLimit stuff if the results were not grabbed out of the cache
                        If Not AddressData.Tables(0).Rows(0)("UsageRange") = "CACHED" Then
                            DataPlan_Limit = CLng(AddressData.Tables(0).Rows(0)("DataPlanLimit"))
                            Total_Used = CLng(AddressData.Tables(0).Rows(0)("TotalUsed"))
                            Total_Remaining = CLng(AddressData.Tables(0).Rows(0)("TotalRemaining"))
                            Common.IsSubscription = CBool(AddressData.Tables(0).Rows(0)("IsSubscription"))
                        End If

                        ' The same one-batch overrun tolerance applies, now with batches of 200.
                        If (Total_Used - DataPlan_Limit) > iBatchSize Then
                            For jx = 0 To vAddress.Length - 1
                                vData(jx, 0) = "Your calculation limit of " & DataPlan_Limit & " has been exceeded."
                            Next
                            Return vData
                        End If

                        Dim intLastRowIndex As Integer
                        'Put results into appropriate place in the output array
                        If ix = lTotal - 1 Then
                            ' The last-batch row count is computed as in the first mode.
                            intLastRowIndex = vAddress.Length - 1 - ((lTotal - 1) * iBatchSize)
                        Else
                            intLastRowIndex = iBatchSize - 1
                        End If

                        For jx = 0 To intLastRowIndex
                            ' Results are placed by the same ix * 200 + jx mapping as in the first
                            ' mode.
                            vData(ix * iBatchSize + jx, 0) = GetAddressField(Field, AddressData.Tables(1).Rows(jx))
                            If vData(ix * iBatchSize + jx, 0) = "" Then
                                vData(ix * iBatchSize + jx, 0) = "N/A"
                            End If
                        Next

                        ' jx is one past intLastRowIndex, so this is the first row the batch did
                        ' not write.
                        lNextRow = ix * iBatchSize + jx

                        ' The same Total_Remaining stop applies as in the first mode.
                        If Total_Remaining <= 0 Then
                            For jx = lNextRow To vAddress.Length - 1
                                vData(jx, 0) = "Your calculation limit of " & DataPlan_Limit & " has been exceeded."
                            Next
                            Return vData
                        End If
                    Next
                End If

            Catch ex As Exception
                ' Any exception, including a missing table or column in the reply, overwrites
                ' every row, even rows filled by earlier batches.
                For jx = 0 To vAddress.Length - 1
                    vData(jx, 0) = "Could not download data from server: " & ex.Message
                Next
            Finally
            End Try

            ' Returns results, messages, or both mixed, one per input row.
            Return vData
        End Function
#End Region

#Region "ZenvaNix Function Code"

        ''' <summary>
        ''' Runs one service request per row produced by SplitDataPoints and flattens every result
        ''' row into a list. The field is taken by name, ignoring case. Every failure is rethrown,
        ''' so each caller decides how to show it.
        ''' </summary>
        Private Shared Function GetDataField(ByVal FeedType As String, ByVal strDataPoints As String, ByVal strField As String, ByVal CombineRows As Boolean) As String()
            Dim aData = New List(Of String)

            Try
                Dim matrixList = New List(Of String)
                ' Each ArrayList item is used as a String() row and sent as one request.
                Dim fullDataArray As ArrayList = SplitDataPoints(strDataPoints)
                Dim ReturnData As DataSet

                For Each row As String() In fullDataArray
                    Dim dataPoints As String = String.Join(",", row)

                    ' A new service object is created and the credentials are decrypted for every
                    ' row.
                    Dim ZD As ZenvaNix.DataService.ZipData = New ZenvaNix.DataService.ZipData()
                    Dim username As String = DecryptString(SessionUsername, SystemPassCode)
                    Dim password As String = DecryptString(SessionPassword, SystemPassCode)
                    ' A FeedType other than these three leaves ReturnData unset. The next access then
                    ' throws, and the Catch hands the error on to the worksheet function.
                    Select Case FeedType
                        Case "JALRARENCanadianData"
                            ReturnData = ZD.GetCanadian(username, password, row, False)
                        Case "JALRARENZip4Data"
                            ReturnData = ZD.GetZip4(username, password, row, False)
                        Case "JALRARENTigerData"
                            ReturnData = ZD.GetTiger(username, password, row, False)
                    End Select

                    'Only update the DataPlanLimit stuff if the results were not grabbed out of the cache
                    If Not ReturnData.Tables(0).Rows(0)("UsageRange") = "CACHED" Then
                        DataPlan_Limit = CLng(ReturnData.Tables(0).Rows(0)("DataPlanLimit"))
                        Total_Used = CLng(ReturnData.Tables(0).Rows(0)("TotalUsed"))
                        Total_Remaining = CLng(ReturnData.Tables(0).Rows(0)("TotalRemaining"))
                        Common.IsSubscription = CBool(ReturnData.Tables(0).Rows(0)("IsSubscription"))
                    End If

                    ' Each result row adds one entry, keeping order, so callers can place results
                    ' by position. The first column whose name matches strField wins. No match or
                    ' an empty value gives "N/A".
                    For Each r As DataRow In ReturnData.Tables(1).Rows
                        Dim value As String = ""
                        For Each c As DataColumn In ReturnData.Tables(1).Columns
                            If c.ColumnName.ToUpper = strField.ToUpper Then
                                value = r(c).ToString
                                Exit For
                            End If
                        Next

                        If value.Length = 0 Then
                            aData.Add("N/A")
                        Else
                            aData.Add(value)
                        End If
                    Next
                Next
            Catch ex As Exception
                ' Throw rethrows with the original stack. JALRARENData turns the error into its
                ' download message.
                Throw
            Finally
            End Try

            Return aData.ToArray
        End Function

        ''' <summary>
        ''' Reduces one result row to a single text value. A non-empty error_message always wins.
        ''' Otherwise the value comes from the column chosen by the requested field name.
        ''' </summary>
        Friend Shared Function GetAddressField(ByVal RequestedField As String, ByVal dr As System.Data.DataRow) As String
            Try
                Dim dataRequested As String

                ' When the service reports an error for an address, the cell shows that message
                ' whatever field was asked for.
                If dr.Item("error_message").ToString.Length <> 0 Then
                    dataRequested = dr.Item("error_message")
                    Return dataRequested
                End If

                ' Lower-casing makes the field names case-insensitive. A name not listed leaves
                ' dataRequested unassigned, so Nothing is returned.
                Select Case RequestedField.ToLower
                    Case "address_in" : dataRequested = dr.Item("AddressIn").ToString                        ' For ambiguous address matches only
                    Case "city/state/zip_in" : dataRequested = dr.Item("CityStateZipIn").ToString            ' For ambiguous address matches only
                    Case "address_out" : dataRequested = dr.Item("AddressOut").ToString                      ' Standardized and dominant address line 1
                    Case "address_out_street" : dataRequested = dr.Item("StreetAddressOut").ToString         ' Standardized and dominant street only address line 1
                    Case "address_out_street2" : dataRequested = dr.Item("SuiteOut").ToString                  ' Standardized and dominant address line 2
                    Case "city/state/zip_out" : dataRequested = dr.Item("CityStateZipOut").ToString          ' Standardized and dominant address line 3 containing City, State and Zip Code
                    Case "full_address_out" : dataRequested = dr.Item("FullAddressOut").ToString             ' Standardized and dominant address (address, city, state, zipcode)
                    Case "city" : dataRequested = dr.Item("City").ToString                                   ' City name (see city state zips )
                    Case "state" : dataRequested = dr.Item("State").ToString                                 ' 2 digit state abbreviation (see city state zips )
                    Case "zip" : dataRequested = dr.Item("Zipcode").ToString                                 ' 5 digit zipcode (see 9 digit zipcode)
                    Case "zip4" : dataRequested = dr.Item("Zip4").ToString                                   ' Plus 4 extension (see 9 digit zipcode)
                    Case "address_type" : dataRequested = dr.Item("AddressType").ToString                    ' 0 = Street address, 1 = Residential P.O. Box, 2 = General Delivery Address, 3 = Community Box PO Box, 4 = Highway Contract Route, 5 = Rural Route
                    Case "county" : dataRequested = dr.Item("County").ToString                               ' County name (see city state zips )
                    Case "county_fips" : dataRequested = dr.Item("CountyFIPS").ToString                      ' County fips code (see city state zips )
                    Case "state_fips" : dataRequested = dr.Item("StateFIPS").ToString                        ' State fips code (see city state zips )
                    Case "time_zone" : dataRequested = dr.Item("TimeZone").ToString                          ' Time zone of city state combination (see city state zips )
                    Case "dpbc" : dataRequested = dr.Item("DPBC").ToString                                   ' Delivery Point Barcode
                    Case "congressional_district" : dataRequested = dr.Item("CongressionalDistrict").ToString ' 2 digit congressional district (see 9 digit zipcode)
                    Case "9digit_zip" : dataRequested = dr.Item("NineDigitZipcode").ToString                 ' Concatenation of Zipcode and Zip4 (12345-6789)
                End Select

                Return dataRequested
            Catch ex As Exception
                ' A missing column or a failed read shows a message box and returns an empty
                ' string, which the callers turn into "N/A".
                MessageBox.Show("GetAddressField: " & ex.Message, "Application Error")
                Return String.Empty
            End Try
        End Function

#End Region

    End Class

End Class
