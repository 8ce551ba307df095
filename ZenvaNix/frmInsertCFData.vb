''' <summary>
''' Writes a JALRARENData formula into the active cell: the feed, one of its fields (by display
''' name) and the cell or range holding the data items.
''' </summary>
Public Class frmInsertCFData

    ''' <summary>
    ''' Preselects a feed when the form loads, and after OK holds the feed named in the written
    ''' formula.
    ''' </summary>
    Public FeedType As String
    ''' <summary>
    ''' Set True only after OK has written the formula, and False on Cancel.
    ''' </summary>
    Public CreateUndo As Boolean

    Private ReadOnly _ExcelApp As Excel._Application
    ''' <summary>
    ''' The credentials stay encrypted here and are decrypted only if the feed list still has to be
    ''' fetched.
    ''' </summary>
    Private ReadOnly _Username As String
    Private ReadOnly _Password As String

    Public Sub New(ByVal ExcelApp As Excel._Application, ByVal Username As String, ByVal Password As String, ByVal FeedType As String)
        InitializeComponent()
        _ExcelApp = ExcelApp
        _Username = Username
        _Password = Password
        Me.FeedType = FeedType
    End Sub

    Private Sub frmInsertCFData_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The feed list is fetched once into Common.DataFeeds and then reused.
            If Common.DataFeeds Is Nothing Then
                Common.DataFeeds = New DataService.DataFeeds().GetDataFeeds(Common.DecryptString(_Username, Common.SystemPassCode), Common.DecryptString(_Password, Common.SystemPassCode))
            End If
            For Each feed As DataRow In Common.GetFeedIDs(Common.DataFeeds).Rows
                cboFeeds.Items.Add(feed("FeedName").ToString)
            Next
            ' If FeedType is Nothing or not a listed feed, IndexOf returns -1 and the first feed
            ' is chosen; setting SelectedIndex fills the field list.
            Dim current As Integer = cboFeeds.Items.IndexOf(If(FeedType, ""))
            cboFeeds.SelectedIndex = If(current < 0, 0, current)
        Catch ex As Exception
            MessageBox.Show("ZenvaNix.InsertZenvaNixData: " & ex.Message, "Unable To Complete Request", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub cboFeeds_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFeeds.SelectedIndexChanged
        cboFields.Items.Clear()
        ' Each row pairs a feed with one field, so the rows matching the chosen feed give its
        ' fields.
        For Each field As DataRow In Common.DataFeeds.Rows
            If field("FeedName").ToString = cboFeeds.Text Then cboFields.Items.Add(field("FieldDisplayName").ToString)
        Next
        If cboFields.Items.Count > 0 Then cboFields.SelectedIndex = 0
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If cboFields.Text.Length = 0 OrElse Not CBool(Common.TestAddress(_ExcelApp, txtDataRange.Text)) Then
            MessageBox.Show("Please choose a field and the cell or range that holds the data items, such as A2 or A2:A20.", "Missing Required Data", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        ' Address(False, False) turns typed text such as "$a$2:$a$20" into relative "A2:A20".
        Dim dataRange As String = _ExcelApp.Range(txtDataRange.Text).Address(False, False)
        FeedType = cboFeeds.Text
        CreateUndo = True
        ' The doubled quotes become literal quotes, so feed "F1", field "Price" and range A2 give
        ' =JALRARENData("F1","Price",A2).
        _ExcelApp.ActiveCell.Formula = String.Format("=JALRARENData(""{0}"",""{1}"",{2})", FeedType, cboFields.Text, dataRange)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        CreateUndo = False
        Me.Close()
    End Sub

End Class
