''' <summary>
''' The data request: the feed, its fields in order (with blank separators), the first data item
''' and how the data is laid out. Master reads the choices once the dialog closes.
''' </summary>
Public Class frmZenvaNix

    ''' <summary>
    ''' Key of the last-used fields that Master stores per feed in the registry.
    ''' </summary>
    Friend Const LastFieldsKey As String = "ENCRYPTION_KEY_PLACEHOLDER"

    ''' <summary>
    ''' Read at load to preselect a feed, and overwritten with the chosen feed only when OK
    ''' succeeds.
    ''' </summary>
    Public FeedType As String
    Public FirstSymbolLocation As String
    ''' <summary>
    ''' Starts True and only cmdOK_Click clears it, so closing the form by its title bar counts as
    ''' cancelled.
    ''' </summary>
    Public Cancel As Boolean = True
    ''' <summary>
    ''' Set when loading the form or switching feeds throws; the form stays open with whatever the
    ''' lists hold by then.
    ''' </summary>
    Public AppERR As Boolean
    ''' <summary>
    ''' One row per field of each feed; this form reads its FeedName, FieldDisplayName, FieldName
    ''' and FieldId columns.
    ''' </summary>
    Public DataFeeds As DataTable

    Private ReadOnly _ExcelApp As Excel._Application
    Private ReadOnly _LastRequest As LastRequest

    Public Sub New(ByVal ExcelApp As Excel._Application, ByVal DataFeeds As DataTable, ByVal FeedType As String, ByVal LastRequest As LastRequest)
        InitializeComponent()
        _ExcelApp = ExcelApp
        _LastRequest = LastRequest
        Me.DataFeeds = DataFeeds
        Me.FeedType = FeedType
    End Sub

    Private Sub frmZenvaNix_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            txtFirstSymLoc.Text = CStr(_ExcelApp.ActiveCell.Address)
            If _LastRequest IsNot Nothing Then
                ' optInColumns is always set to the opposite of optInRows, while the two
                ' range-override options are restored each on its own.
                optInRows.Checked = _LastRequest.IndexListStyle = LastRequest.IndexListStyles.Rows
                optInColumns.Checked = Not optInRows.Checked
                optRangeOverride.Checked = _LastRequest.RangeOverride
                optNoRangeOverride.Checked = _LastRequest.NoRangeOverride
                chkShowHeadings.Checked = _LastRequest.ShowHeadings
                chkDataFormatting.Checked = _LastRequest.DataFormating
            End If

            For Each feed As DataRow In Common.GetFeedIDs(DataFeeds).Rows
                cboFeeds.Items.Add(feed("FeedName").ToString)
            Next
            Dim current As Integer = cboFeeds.Items.IndexOf(If(FeedType, ""))
            ' Setting SelectedIndex raises cboFeeds_SelectedIndexChanged, which fills the field
            ' lists. A FeedType that is Nothing or not listed selects the first feed, and an empty
            ' feed list makes this line throw, which sets AppERR.
            cboFeeds.SelectedIndex = If(current < 0, 0, current)
        Catch ex As Exception
            AppERR = True
        End Try
    End Sub

    ''' <summary>
    ''' Lists the feed's fields, and selects those of the last request for this feed, else the
    ''' feed's last-used fields.
    ''' </summary>
    Private Sub cboFeeds_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFeeds.SelectedIndexChanged
        Try
            Dim feed As String = cboFeeds.Text
            ' Both lists are cleared, so switching feeds discards the fields selected for the
            ' previous feed.
            lstbAvailable.Items.Clear()
            lstbSelected.Items.Clear()
            For Each field As DataRow In DataFeeds.Rows
                If field("FeedName").ToString = feed Then
                    lstbAvailable.Items.Add(New ZenvaNixDataField(field("FieldDisplayName").ToString, field("FieldName").ToString, field("FieldId").ToString))
                End If
            Next

            Dim lastFields() As String = Nothing
            ' The last request's fields are used only when that request was for this feed;
            ' otherwise the registry value stored under the feed's name is used, if there is one.
            If _LastRequest IsNot Nothing AndAlso _LastRequest.DataFeed = feed Then
                lastFields = {_LastRequest.SelectedFieldHeaders, _LastRequest.SelectedFieldNames, _LastRequest.SelectedFieldIDs}
            ElseIf RegistryHelper.GetValue(feed).Length > 0 Then
                lastFields = Split(Common.DecryptString(RegistryHelper.GetValue(feed), LastFieldsKey), "|")
            End If
            ' The saved text must split into exactly three parts with at least one name; for
            ' example, "Open,Close|OPEN,CLOSE|1,2" restores two fields. Headers and IDs are
            ' matched to names by position, so a part with fewer entries throws and sets AppERR.
            If lastFields IsNot Nothing AndAlso lastFields.Length = 3 AndAlso lastFields(1).Length > 0 Then
                Dim headers() As String = Split(lastFields(0), ","), names() As String = Split(lastFields(1), ","), ids() As String = Split(lastFields(2), ",")
                For i As Integer = 0 To names.Length - 1
                    lstbSelected.Items.Add(New ZenvaNixDataField(headers(i), names(i), ids(i)))
                Next
            End If
        Catch ex As Exception
            AppERR = True
        End Try
    End Sub

    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        For Each field As ZenvaNixDataField In lstbAvailable.SelectedItems
            ' A field already selected, compared by FieldName, is skipped. Separators come only
            ' from cmdSeparator_Click, so several of them can be in the list.
            If Not lstbSelected.Items.Cast(Of ZenvaNixDataField).Any(Function(f) f.FieldName = field.FieldName) Then
                lstbSelected.Items.Add(field)
            End If
        Next
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        ' ToList copies the selection first, because removing items changes SelectedItems while it
        ' is being enumerated.
        For Each field As ZenvaNixDataField In lstbSelected.SelectedItems.Cast(Of ZenvaNixDataField).ToList
            lstbSelected.Items.Remove(field)
        Next
    End Sub

    Private Sub cmdSeparator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSeparator.Click
        ' A separator is a field whose header and name are both Common.BlankField, with ID "0".
        lstbSelected.Items.Add(New ZenvaNixDataField(Common.BlankField, Common.BlankField, "0"))
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If Not CBool(Common.TestAddress(_ExcelApp, txtFirstSymLoc.Text)) Then
            MessageBox.Show("The first data item must be a cell address, such as A2.", "Invalid Cell Address", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If lstbSelected.Items.Count = 0 Then
            MessageBox.Show("Please select at least one field.", "No Field Selected", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' The outputs are set only after both checks pass, and only together with Cancel being
        ' False.
        FeedType = cboFeeds.Text
        FirstSymbolLocation = txtFirstSymLoc.Text
        Cancel = False
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Cancel = True
        Me.Close()
    End Sub

End Class
