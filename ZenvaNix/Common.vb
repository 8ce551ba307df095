Imports System.Text
Imports JALRAREN.Common.Extensions
Imports ZenvaNix.DataService

''' <summary>
''' Keeps account, usage and session state in shared fields and supplies static helpers for the rest
''' of the program. CheckReg decrypts the session credentials with SystemPassCode, asks the account
''' service for the license and usage, and copies the usage figures into the shared fields.
''' IsPlanLimitReached reads Total_Remaining and calls CheckReg again before it reports a limit.
''' EncryptString and DecryptString build the same key from a passphrase, so text only round-trips
''' under the same passphrase. SplitDataPoints cuts a comma list into chunks of at most 1000 through
''' SplitData, and the other helpers format codes, turn column numbers into letters and resolve
''' Excel cell references.
''' </summary>
Public Class Common

#Region " Declarations "

    ''' <summary>
    ''' Passphrase given to EncryptString and DecryptString for the session credentials; changing it
    ''' makes existing SessionUsername and SessionPassword values decrypt to an empty string.
    ''' </summary>
    Public Const SystemPassCode As String = "<SYSTEM_PASS_CODE>"

    ''' <summary>
    ''' Expected in the Base64 form that EncryptString produces; CheckReg and GetDBFieldName decrypt
    ''' it with SystemPassCode before calling the services.
    ''' </summary>
    Public Shared SessionUsername As String
    Public Shared SessionPassword As String
    Public Shared SessionCustomerId As Short

    Public Const BlankField As String = "- - - - - - - - - - - - - - - - - - - - - - - - - - - -"

    Public Shared IsTrialPeriod As Boolean
    Public Shared IsTrialPeriodExpired As Boolean
    Public Shared IsDisabled As Boolean
    Public Shared DataPlan_Limit As Long
    Public Shared DataPlan As String
    Public Shared IsSubscription As Boolean
    Public Shared Total_Used As Long
    ''' <summary>
    ''' Starts at 0, so the first IsPlanLimitReached call before any successful CheckReg always
    ''' triggers a CheckReg refresh.
    ''' </summary>
    Public Shared Total_Remaining As Long
    Public Shared Usage_Range As String

    Public Shared SingleArrayDataPointCount As Long
    Public Shared DSingleArrayDataPointCount As Long
    Public Shared FeedType As String

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Cache behind DataFeeds; it stays Nothing until GetDBFieldName loads it or a caller assigns
    ''' it.
    ''' </summary>
    Private Shared _DataFeeds As DataTable = Nothing

#End Region

#Region " Properties "

    ''' <summary>
    ''' One table is shared by every caller; setting it to Nothing makes the next GetDBFieldName
    ''' call fetch it again from the service.
    ''' </summary>
    Public Shared Property DataFeeds() As DataTable
        Get
            Return _DataFeeds
        End Get
        Set(value As DataTable)
            _DataFeeds = value
        End Set
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Reads the file version resource of the running assembly's file, not the assembly version
    ''' attribute; CheckReg sends it to ReadLicense.
    ''' </summary>
    Public Shared Function GetApplicationVersion() As String
        Dim applicationAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim versionInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(applicationAssembly.Location)
        Return versionInfo.FileVersion
    End Function

    ''' <summary>
    ''' Returns True only on the path where the license exists and is active. A successful login in
    ''' the missing-license or exception paths still ends in False, and an inactive license returns
    ''' False without showing the login form.
    ''' </summary>
    Public Shared Function CheckReg() As Boolean
        Try
            ' Or evaluates both tests; the login form only runs when a credential is missing.
            If SessionUsername.IsNullOrEmpty = True Or SessionPassword.IsNullOrEmpty = True Then
                Using frm As New frmAccountLogin
                    frm.ShowDialog()
                    If frm.Success = False Then
                        Return False
                    End If
                End Using
            End If
            ' DecryptString returns an empty string instead of throwing, so corrupt session values
            ' reach ReadLicense as empty strings.
            Dim Username As String = DecryptString(SessionUsername, SystemPassCode)
            Dim Password As String = DecryptString(SessionPassword, SystemPassCode)

            Dim obj As New DataService.Account
            Dim license = obj.ReadLicense(Username, Password, GetApplicationVersion)
            If license IsNot Nothing Then
                If license.IsActive Then
                    'Get Usage and Data Plan name
                    Dim usage = obj.ReadUsage(Username, Password, False)
                    ' When usage is Nothing, the shared usage fields keep their earlier values and
                    ' True is still returned.
                    If usage IsNot Nothing Then
                        DataPlan = usage.DataplanName
                        DataPlan_Limit = usage.DataplanLimit
                        Total_Used = usage.TotalUsed
                        Total_Remaining = usage.TotalRemaining
                        Usage_Range = usage.UsageRange
                        IsSubscription = usage.IsSubscription
                        ' Exact text match on the service message; IsTrialPeriodExpired is set to
                        ' True here but never reset in this class.
                        If license.Message = "Account Trial Period Ended" Then
                            IsTrialPeriodExpired = True
                        End If
                    End If

                    Return True
                End If
            Else
                Using frm As New frmAccountLogin
                    frm.ShowDialog()
                    If frm.Success = False Then
                        Return False
                    End If
                End Using
            End If

        Catch ex As Exception
            ' Any exception from the service calls or the first login form lands here; the result
            ' is False even after a successful login.
            Using frm As New frmAccountLogin
                frm.ShowDialog()
                If frm.Success = False Then
                    Return False
                End If
            End Using
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Trusts the cached Total_Remaining and only when it is 0 or less refreshes it through
    ''' CheckReg, whose result is ignored, then tests again. For example, cached 0 and refreshed 50
    ''' returns False with no message, while refreshed 0 returns True with LimitMessage filled.
    ''' </summary>
    Public Shared Function IsPlanLimitReached(Optional DisplayMessage As Boolean = True, Optional ByRef LimitMessage As String = "") As Boolean

        If Total_Remaining <= 0 Then 'Check if it's just become available.
            CheckReg()
            If Total_Remaining <= 0 Then
                'Create and display error message
                If IsTrialPeriod = True Then
                    LimitMessage = "Your trial period limit has been reached!  Please visit www.streamer-vendor.example/ZenvaNix/ to start a subscription."
                    ' With DisplayMessage False the caller gets the text through LimitMessage and
                    ' shows it itself.
                    If DisplayMessage = True Then MessageBox.Show(LimitMessage, "Data Plan Limit")
                Else
                    ' With DataPlan_Limit 1000 this reads "Your data plan limit of 1000 requests
                    ' has been reached for this billing period."
                    LimitMessage = String.Format("Your data plan limit of {0} requests has been reached for this billing period.", DataPlan_Limit)
                    If DisplayMessage = True Then MessageBox.Show(LimitMessage, "Data Plan Limit")
                End If
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Reads only the cached IsDisabled flag and asks the service nothing.
    ''' </summary>
    Public Shared Function IsAccountDisabled(Optional DisplayMessage As Boolean = True, Optional ByRef Message As String = "") As Boolean
        If IsDisabled Then
            Message = "Your account is currently disabled.  Please feel free to contact customer support for further assistance!"
            If DisplayMessage = True Then MessageBox.Show(Message, "Account Status")
            Return True
        End If
        Return False
    End Function

    Public Shared Function CheckEmail(ByVal Value As String) As Boolean
        ' Allows only letters, digits, hyphen, underscore, @ and dot; Regex.IsMatch throws
        ' ArgumentNullException for Nothing.
        If System.Text.RegularExpressions.Regex.IsMatch(Value, "^[-A-Za-z0-9_@.]+$") = False Then
            Return False
        End If
        ' Make sure the @ symbol is not at the very first character and
        ' there are at least three characters after it.
        Dim At_Pos As Integer = Value.IndexOf("@"c)
        If At_Pos <= 0 Or At_Pos >= Value.Length - 3 Then Return False
        ' Make sure there is no second @ symbol in the string.
        If Value.IndexOf("@"c, At_Pos + 1) >= 0 Then Return False
        ' Takes the last dot, which must sit at least two places after @, so "a@.bc" (Dot_Pos 2,
        ' At_Pos 1) is rejected.
        Dim Dot_Pos As Integer = Value.LastIndexOf("."c)
        ' Make sure last_dot_pos >= at least one character after the 
        ' at sign(At_Pos).
        If Dot_Pos < 0 Or Dot_Pos <= At_Pos + 1 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Returns one FeedID/FeedName row per distinct FeedID in first-seen order; for repeated ids
    ''' the first FeedName wins. DataTable column lookup ignores case, so "FeedId" and "FeedID" name
    ''' the same column, and CInt throws on a DBNull id.
    ''' </summary>
    Public Shared Function GetFeedIDs(dtFeeds As DataTable) As DataTable
        Dim utbl As New Hashtable
        Dim dt As New DataTable
        Dim FeedId As Integer
        dt.Columns.Add("FeedID", Type.GetType("System.Int32"))
        dt.Columns.Add("FeedName", Type.GetType("System.String"))
        For Each r As DataRow In dtFeeds.Rows
            If Not utbl.ContainsKey(r("FeedID")) Then
                Dim nRow As DataRow = dt.NewRow
                FeedId = CInt(r("FeedId"))
                nRow("FeedId") = FeedId
                nRow("FeedName") = r("FeedName").ToString
                utbl.Add(r("FeedID"), r("FeedName"))
                dt.Rows.Add(nRow)
            End If
        Next
        Return dt
    End Function

    ''' <summary>
    ''' Loads the feed table once through the data service with the decrypted credentials, then
    ''' returns the FieldName of the first row whose FieldDisplayName matches. It returns an empty
    ''' string on no match or on any exception, and a failed load leaves DataFeeds Nothing so the
    ''' next call retries.
    ''' </summary>
    Public Shared Function GetDBFieldName(displayFieldName As String) As String
        Try
            Dim dbFieldName As String = String.Empty
            If DataFeeds Is Nothing Then
                Dim ws As New DataService.DataFeeds
                DataFeeds = ws.GetDataFeeds(DecryptString(SessionUsername, SystemPassCode), DecryptString(SessionPassword, SystemPassCode))
            End If
            Dim qry = (From DataFields As DataRow In DataFeeds Where DataFields("FieldDisplayName") = displayFieldName Select DataFields("FieldName"))
            Dim DBName As String = String.Empty
            For Each row In qry
                DBName = row
                Exit For
            Next
            Return DBName
        Catch
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' "12345-6789" becomes "12345" and "123" becomes "00123"; "N/A" is returned as is.
    ''' </summary>
    Public Shared Function FormatZip(ByVal ZipCode As String) As String

        If ZipCode = "N/A" Then Return ZipCode

        Dim dash_pos As Long

        dash_pos = InStr(ZipCode, "-")
        If dash_pos > 0 Then
            ZipCode = Left(ZipCode, CInt((dash_pos - 1)))
        End If

        'Returns up to the 5th digit of the zip code
        ZipCode = Left(ZipCode, 5)
        ' After truncation Len is at most 5, so the count of leading zeros is never negative; an
        ' empty input gives "00000".
        Return Left("00000", 5 - Len(ZipCode)) & ZipCode

    End Function

    ''' <summary>
    ''' Input that already holds a space is returned unchanged; otherwise the first three and last
    ''' three characters are joined with a space, so "A1A1A1" becomes "A1A 1A1".
    ''' </summary>
    Public Shared Function FormatPostalCode(PostalCode As String) As String
        If InStr(PostalCode, " ") <> 0 Then
            Return PostalCode
        Else
            Return Left(PostalCode, 3) & " " & Right(PostalCode, 3)
        End If
    End Function

    ''' <summary>
    ''' Works on a late-bound Excel application object. A reference that starts with R and has a C
    ''' anywhere in positions 3 to 10, such as "R2C3", goes through ConvertFormula with reference
    ''' styles 2 and 1 before its Address is read; every other reference goes straight to
    ''' Range.Address.
    ''' </summary>
    Public Shared Function RefAddress_chk(ByRef objApp As Object, CellReference As String) As String
        Dim output As String = ""

        If Mid(CellReference, 1, 1) = "R" Then
            If Mid(CellReference, 3, 1) = "C" Or Mid(CellReference, 4, 1) = "C" Or Mid(CellReference, 5, 1) = "C" Or Mid(CellReference, 6, 1) = "C" Or Mid(CellReference, 7, 1) = "C" Or Mid(CellReference, 8, 1) = "C" Or Mid(CellReference, 9, 1) = "C" Or Mid(CellReference, 10, 1) = "C" Then
                output = objApp.ConvertFormula(Formula:=CellReference, fromReferenceStyle:=2, toReferenceStyle:=1)
                output = CStr(objApp.Range(output).Address)
            Else
                output = CStr(objApp.Range(CellReference).Address)
            End If
        Else
            output = CStr(objApp.Range(CellReference).Address)
        End If
        Return output
    End Function

    ''' <summary>
    ''' Handles at most two letters. For 28, Int(27/26)+64 is 65 ("A") and 27 Mod 26 + 65 is 66
    ''' ("B"), giving "AB"; 702 gives "ZZ".
    ''' </summary>
    Public Shared Function ColumnLetter(ColumnNumber As Integer) As String
        If (ColumnNumber > 26) Then
            Dim FirstLetterCode As Integer = Int((ColumnNumber - 1) / 26) + 64
            Dim SecondLetterCode As Integer = ((ColumnNumber - 1) Mod 26) + 65
            Return Chr(FirstLetterCode) & Chr(SecondLetterCode)
        Else
            Return Chr(ColumnNumber + 64)
        End If
    End Function

    ''' <summary>
    ''' In Visual Basic, Nothing also compares equal to "", so both return True; every other value
    ''' leaves the implicit False.
    ''' </summary>
    Public Shared Function IsEmpty(ByVal strData As String) As Boolean
        If (strData = "") Then IsEmpty = True
    End Function

    ''' <summary>
    ''' Each pass takes up to 1000 points from SplitData, which rewrites strSplitData with the rest
    ''' and sets the marker "!" after the last chunk. 2500 points give chunks of 1000, 1000 and 500,
    ''' exactly 1000 give one chunk, and an empty string gives one chunk holding a single empty
    ''' item.
    ''' </summary>
    Public Shared Function SplitDataPoints(ByVal strDataPoints As String) As ArrayList
        Dim strSplitData As String = strDataPoints
        Dim strRemainingData As String = " "
        Dim arSplitData As New ArrayList

        While (strRemainingData <> "!")
            ' SplitData appends to this value and later strips its first character, so it must
            ' start as one space on every pass.
            strRemainingData = " "
            'Catches end
            Dim arData As String() = SplitData(strSplitData, strRemainingData)
            If arData(0) = " " Then
                Exit While
            End If
            arSplitData.Add(arData)
        End While

        Return arSplitData
    End Function

    ''' <summary>
    ''' Builds DPCount copies of a sample code, a Canadian-format one for the Canadian data feed and
    ''' a ZIP+4 one for any other, joined by commas; DPCount 2 gives "07869-4212,07869-4212". A
    ''' count of 0 or less makes Substring throw because the builder is empty.
    ''' </summary>
    Public Shared Function SetDataPoints(ByVal DataFeed As String, ByVal DPCount As Integer) As String

        Dim str As New StringBuilder("")
        Dim CtNum As Integer = DPCount

        For x As Integer = 1 To CtNum
            Select Case DataFeed = "JALRARENCanadianData"
                Case True
                    str.Append("A0A 1A0,")
                Case Else
                    str.Append("07869-4212,")
            End Select
        Next

        Return str.ToString.Substring(0, str.ToString.Length - 1)

    End Function

    ''' <summary>
    ''' Gets a 32-byte AES key from the 16-byte MD5 hash of the ASCII passphrase and encrypts in ECB
    ''' mode with RijndaelManaged's default PKCS7 padding, returning Base64 or an empty string on
    ''' any exception.
    ''' </summary>
    Public Shared Function EncryptString(input As String, pass As String) As String

        Dim aes As New System.Security.Cryptography.RijndaelManaged
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim output As String = String.Empty

        Try

            Dim byt_key(31) As Byte
            Dim hash() As Byte = md5.ComputeHash(System.Text.Encoding.ASCII.GetBytes(pass))
            Array.Copy(hash, 0, byt_key, 0, 16)
            ' The second copy starts at 15, so byte 15 ends up as hash byte 0, bytes 16 to 30 hold
            ' hash bytes 1 to 15, and byte 31 stays 0; DecryptString must build the key the same
            ' way.
            Array.Copy(hash, 0, byt_key, 15, 16)

            aes.Key = byt_key
            aes.Mode = Security.Cryptography.CipherMode.ECB

            Dim encryptor As System.Security.Cryptography.ICryptoTransform = aes.CreateEncryptor()
            ' ASCII turns each non-ASCII character into "?", so such text does not round-trip.
            Dim values() As Byte = System.Text.Encoding.ASCII.GetBytes(input)
            output = Convert.ToBase64String(encryptor.TransformFinalBlock(values, 0, values.Length))

            Return output

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Reverses EncryptString with the same key construction; bad Base64, Nothing input or a
    ''' padding error from a wrong passphrase is caught and returns an empty string.
    ''' </summary>
    Public Shared Function DecryptString(input As String, pass As String) As String

        Dim aes As New System.Security.Cryptography.RijndaelManaged
        Dim md5 As New System.Security.Cryptography.MD5CryptoServiceProvider
        Dim output As String = String.Empty

        Try

            Dim byt_key(31) As Byte
            Dim hash() As Byte = md5.ComputeHash(System.Text.Encoding.ASCII.GetBytes(pass))
            Array.Copy(hash, 0, byt_key, 0, 16)
            Array.Copy(hash, 0, byt_key, 15, 16)

            aes.Key = byt_key
            aes.Mode = Security.Cryptography.CipherMode.ECB

            Dim decryptor As System.Security.Cryptography.ICryptoTransform = aes.CreateDecryptor()
            Dim values() As Byte = Convert.FromBase64String(input)
            output = System.Text.Encoding.ASCII.GetString(decryptor.TransformFinalBlock(values, 0, values.Length))

            Return output

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Recursive form with no letter limit: 28 gives NumToLetter(1) &amp; NumToLetter(2) = "AB",
    ''' and 703 gives NumToLetter(27) &amp; NumToLetter(1) = "AAA"; 0 gives "@".
    ''' </summary>
    Public Shared Function NumToLetter(ByVal Col As Integer) As String

        If Col > 26 Then
            Return NumToLetter((Col - 1) \ 26) + NumToLetter((Col - 1) Mod 26 + 1)
        End If

        Return (ChrW(Col + 64)).ToString

    End Function

    Public Shared Function TestAddress(ByRef _objApp As Excel.Application, ByVal argCell As String) As Object

        ' A failing Range lookup is skipped and leaves rg Nothing, so the result is False instead
        ' of an exception.
        On Error Resume Next
        Dim rg As Excel.Range = _objApp.Range(argCell)
        TestAddress = Not rg Is Nothing
        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Takes the first 1000 items of strSplitData and writes the rest back through strSplitData,
    ''' with strRemainingData set to "!" when nothing is left.
    ''' </summary>
    Private Shared Function SplitData(ByRef strSplitData As String, ByRef strRemainingData As String) As String()

        ' The preset capacity matches the 1000-item chunk size.
        Dim arDataPoints As New ArrayList(1000)
        Dim arSingleDP As New ArrayList
        Dim strSplit As String() = strSplitData.Split(","c)

        If strSplit.Length > 1000 Then
            For i As Integer = 0 To strSplit.Length - 1
                If i >= 1000 Then
                    strRemainingData = strRemainingData + strSplit(i).ToString + ","
                Else
                    arDataPoints.Add(strSplit(i).ToString)
                End If
            Next
            ' The rest goes on without the leading space it started from and the last comma.
            strRemainingData = strRemainingData.Substring(1, strRemainingData.Length - 2)
        Else
            For i As Integer = 0 To strSplit.Length - 1
                arDataPoints.Add(strSplit(i).ToString)
            Next
            strRemainingData = "!"
        End If

        strSplitData = strRemainingData

        ' The items came from a comma split and hold no commas, so the join-and-split gives back
        ' the same chunk as a String array.
        Return ArrayListToString(arDataPoints).Split(","c)

    End Function

    ''' <summary>
    ''' Hashtable order is not defined, so the rows are returned through a view sorted by FeedID;
    ''' each key must convert to Int16.
    ''' </summary>
    Private Shared Function ReturnFeedDataView(ByVal ht As Hashtable) As DataView
        Dim Feeds As New DataTable
        With Feeds.Columns
            .Add("FeedID", GetType(Int16))
            .Add("FeedName", GetType(String))
        End With
        For Each kvp As DictionaryEntry In ht
            Dim nRow As DataRow = Feeds.NewRow
            nRow("FeedID") = kvp.Key
            nRow("FeedName") = kvp.Value
            Feeds.Rows.Add(nRow)
        Next
        Dim dvFeeds As New DataView(Feeds)
        dvFeeds.Sort = "FeedID ASC"
        Return dvFeeds
    End Function

    Private Shared Function ArrayListToString(ByVal ar As ArrayList) As String
        Return ArrayListToString(ar, ","c)
    End Function

    Private Shared Function ArrayListToString(ByVal ar As ArrayList, ByVal delim As Char) As String
        Return ArrayListToString(ar, delim.ToString)
    End Function

    Private Shared Function ArrayListToString(ByVal ar As ArrayList, ByVal delim As String) As String
        ' ToArray with the String type throws InvalidCastException if any element is not a String.
        Return String.Join(delim, DirectCast(ar.ToArray(GetType(String)), String()))
    End Function

#End Region

End Class
