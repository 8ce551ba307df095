' Shows the account's data plan totals and its list of data requests. LoadUsageData first fills
' the text boxes from shared plan values, then reads fresh usage with the decrypted session
' credentials. It writes the results back into those shared values and binds the request list to
' the grid, so the text boxes show the values held before each call. The Load handler only turns
' off column sorting.
Imports JALRAREN.Common
Imports JALRAREN.Data.Entities.ZipData
Imports ZenvaNix.DataService

Public Class frmDataUsage
    Public Cancel As Boolean

#Region "Form Events"
    Private Sub frmDataUsage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' If the grid has not been bound yet, these columns are not found and the lookup
            ' throws; the Catch swallows that and sorting stays as it was.
            gvDataUsage.Columns("FeedId").SortMode = DataGridViewColumnSortMode.NotSortable
            gvDataUsage.Columns("FeedName").SortMode = DataGridViewColumnSortMode.NotSortable
            gvDataUsage.Columns("DataPoint").SortMode = DataGridViewColumnSortMode.NotSortable
            gvDataUsage.Columns("DateRequested").SortMode = DataGridViewColumnSortMode.NotSortable
        Catch ex As Exception
            'Do Nothing
        End Try
    End Sub
#End Region

    Public Sub LoadUsageData()
        Me.Cursor = Cursors.WaitCursor

        Try
            'load user data usage information
            If IsSubscription Then
                txtDataPlan.Text = DataPlan & " (Monthly Subscription)"
            Else
                txtDataPlan.Text = DataPlan
            End If
            txtPlanLimit.Text = CStr(DataPlan_Limit)
            ' Negative totals are clamped to zero, so -5 displays as "0".
            txtUsedTotal.Text = Math.Max(0L, Total_Used).ToString()
            txtTotalRemaining.Text = Math.Max(0L, Total_Remaining).ToString()

            ' ReadUsage needs the plain username and password, which are held encrypted for the
            ' session and decrypted here with SystemPassCode.
            Dim username As String = DecryptString(SessionUsername, SystemPassCode)
            Dim password As String = DecryptString(SessionPassword, SystemPassCode)
            Dim jalrarenAccount As New Account
            Dim usage As DataUsage = jalrarenAccount.ReadUsage(username, password, True)
            ' When no usage comes back, the shared values and the grid keep their previous
            ' contents, but the labels below are still set.
            If Not usage Is Nothing Then
                DataPlan = usage.DataplanName
                DataPlan_Limit = usage.DataplanLimit
                Total_Used = usage.TotalUsed
                Total_Remaining = usage.TotalRemaining
                Usage_Range = usage.UsageRange
                IsSubscription = usage.IsSubscription

                gvDataUsage.DataSource = usage.DataRequests
                ' These columns exist only after binding, since the grid takes them from the
                ' properties of the DataRequests items.
                gvDataUsage.Columns("FeedId").Visible = False
                gvDataUsage.Columns("FeedName").HeaderText = "Data Feed"
                gvDataUsage.Columns("DataPoint").HeaderText = "Data Point Requested"
                gvDataUsage.Columns("DateRequested").HeaderText = "Date/Time Requested"
                gvDataUsage.SelectionMode = DataGridViewSelectionMode.CellSelect
            End If

            ' A trial period takes precedence over a subscription when both flags are set.
            If IsTrialPeriod Then
                lblInformation.Text = "Below are your data request statistics for your demo period."
                lblLimit.Text = "Demo Limit"
            ElseIf IsSubscription Then
                lblInformation.Text = String.Format("Below are your data request statistics for {0}", Usage_Range)
                lblLimit.Text = "Monthly Limit"
            Else
                lblInformation.Text = "Below are your current data request statistics."
                lblLimit.Text = "Plan Limit"
            End If
        Catch ex As Exception
            ' Any failure, including a failed ReadUsage, is shown in a message box, and Finally
            ' restores the cursor either way.
            MessageBox.Show("ZenvaNix.LoadUsageData: " & ex.Message, "Unable To Complete Request", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

#Region "Command Button Events"
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Hides the form instead of disposing it.
        Me.Hide()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Hide()
    End Sub

    Private Sub frmDataUsage_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Hide()
    End Sub

#End Region
End Class
