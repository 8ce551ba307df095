<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmZenvaNix
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblFeed = New System.Windows.Forms.Label
        Me.cboFeeds = New System.Windows.Forms.ComboBox
        Me.lblAvailable = New System.Windows.Forms.Label
        Me.lstbAvailable = New System.Windows.Forms.ListBox
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.cmdRemove = New System.Windows.Forms.Button
        Me.cmdSeparator = New System.Windows.Forms.Button
        Me.lblSelected = New System.Windows.Forms.Label
        Me.lstbSelected = New System.Windows.Forms.ListBox
        Me.lblFirstSymLoc = New System.Windows.Forms.Label
        Me.txtFirstSymLoc = New System.Windows.Forms.TextBox
        Me.grpLayout = New System.Windows.Forms.GroupBox
        Me.optInColumns = New System.Windows.Forms.RadioButton
        Me.optInRows = New System.Windows.Forms.RadioButton
        Me.grpOverride = New System.Windows.Forms.GroupBox
        Me.optNoRangeOverride = New System.Windows.Forms.RadioButton
        Me.optRangeOverride = New System.Windows.Forms.RadioButton
        Me.chkShowHeadings = New System.Windows.Forms.CheckBox
        Me.chkDataFormatting = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblFeed
        '
        Me.lblFeed.Location = New System.Drawing.Point(12, 15)
        Me.lblFeed.Name = "lblFeed"
        Me.lblFeed.Size = New System.Drawing.Size(90, 20)
        Me.lblFeed.TabIndex = 0
        Me.lblFeed.Text = "Data feed:"
        '
        'cboFeeds
        '
        Me.cboFeeds.Location = New System.Drawing.Point(110, 12)
        Me.cboFeeds.Name = "cboFeeds"
        Me.cboFeeds.Size = New System.Drawing.Size(398, 21)
        Me.cboFeeds.TabIndex = 1
        Me.cboFeeds.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblAvailable
        '
        Me.lblAvailable.Location = New System.Drawing.Point(12, 45)
        Me.lblAvailable.Name = "lblAvailable"
        Me.lblAvailable.Size = New System.Drawing.Size(200, 20)
        Me.lblAvailable.TabIndex = 2
        Me.lblAvailable.Text = "Available fields:"
        '
        'lstbAvailable
        '
        Me.lstbAvailable.Location = New System.Drawing.Point(12, 65)
        Me.lstbAvailable.Name = "lstbAvailable"
        Me.lstbAvailable.Size = New System.Drawing.Size(200, 180)
        Me.lstbAvailable.TabIndex = 3
        Me.lstbAvailable.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(220, 90)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(80, 25)
        Me.cmdAdd.TabIndex = 4
        Me.cmdAdd.Text = "Add >"
        '
        'cmdRemove
        '
        Me.cmdRemove.Location = New System.Drawing.Point(220, 125)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(80, 25)
        Me.cmdRemove.TabIndex = 5
        Me.cmdRemove.Text = "< Remove"
        '
        'cmdSeparator
        '
        Me.cmdSeparator.Location = New System.Drawing.Point(220, 160)
        Me.cmdSeparator.Name = "cmdSeparator"
        Me.cmdSeparator.Size = New System.Drawing.Size(80, 25)
        Me.cmdSeparator.TabIndex = 6
        Me.cmdSeparator.Text = "Separator"
        '
        'lblSelected
        '
        Me.lblSelected.Location = New System.Drawing.Point(308, 45)
        Me.lblSelected.Name = "lblSelected"
        Me.lblSelected.Size = New System.Drawing.Size(200, 20)
        Me.lblSelected.TabIndex = 7
        Me.lblSelected.Text = "Selected fields:"
        '
        'lstbSelected
        '
        Me.lstbSelected.Location = New System.Drawing.Point(308, 65)
        Me.lstbSelected.Name = "lstbSelected"
        Me.lstbSelected.Size = New System.Drawing.Size(200, 180)
        Me.lstbSelected.TabIndex = 8
        Me.lstbSelected.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        '
        'lblFirstSymLoc
        '
        Me.lblFirstSymLoc.Location = New System.Drawing.Point(12, 258)
        Me.lblFirstSymLoc.Name = "lblFirstSymLoc"
        Me.lblFirstSymLoc.Size = New System.Drawing.Size(150, 20)
        Me.lblFirstSymLoc.TabIndex = 9
        Me.lblFirstSymLoc.Text = "First data item (cell):"
        '
        'txtFirstSymLoc
        '
        Me.txtFirstSymLoc.Location = New System.Drawing.Point(170, 255)
        Me.txtFirstSymLoc.Name = "txtFirstSymLoc"
        Me.txtFirstSymLoc.Size = New System.Drawing.Size(120, 20)
        Me.txtFirstSymLoc.TabIndex = 10
        '
        'grpLayout
        '
        Me.grpLayout.Controls.Add(Me.optInColumns)
        Me.grpLayout.Controls.Add(Me.optInRows)
        Me.grpLayout.Location = New System.Drawing.Point(12, 285)
        Me.grpLayout.Name = "grpLayout"
        Me.grpLayout.Size = New System.Drawing.Size(240, 70)
        Me.grpLayout.TabIndex = 11
        Me.grpLayout.Text = "Data items run"
        '
        'optInColumns
        '
        Me.optInColumns.Location = New System.Drawing.Point(10, 18)
        Me.optInColumns.Name = "optInColumns"
        Me.optInColumns.Size = New System.Drawing.Size(220, 22)
        Me.optInColumns.TabIndex = 12
        Me.optInColumns.Text = "Down a column"
        Me.optInColumns.Checked = True
        '
        'optInRows
        '
        Me.optInRows.Location = New System.Drawing.Point(10, 42)
        Me.optInRows.Name = "optInRows"
        Me.optInRows.Size = New System.Drawing.Size(220, 22)
        Me.optInRows.TabIndex = 13
        Me.optInRows.Text = "Across a row"
        '
        'grpOverride
        '
        Me.grpOverride.Controls.Add(Me.optNoRangeOverride)
        Me.grpOverride.Controls.Add(Me.optRangeOverride)
        Me.grpOverride.Location = New System.Drawing.Point(268, 285)
        Me.grpOverride.Name = "grpOverride"
        Me.grpOverride.Size = New System.Drawing.Size(240, 70)
        Me.grpOverride.TabIndex = 14
        Me.grpOverride.Text = "Existing data beside the items"
        '
        'optNoRangeOverride
        '
        Me.optNoRangeOverride.Location = New System.Drawing.Point(10, 18)
        Me.optNoRangeOverride.Name = "optNoRangeOverride"
        Me.optNoRangeOverride.Size = New System.Drawing.Size(220, 22)
        Me.optNoRangeOverride.TabIndex = 15
        Me.optNoRangeOverride.Text = "Keep it; place the data past it"
        Me.optNoRangeOverride.Checked = True
        '
        'optRangeOverride
        '
        Me.optRangeOverride.Location = New System.Drawing.Point(10, 42)
        Me.optRangeOverride.Name = "optRangeOverride"
        Me.optRangeOverride.Size = New System.Drawing.Size(220, 22)
        Me.optRangeOverride.TabIndex = 16
        Me.optRangeOverride.Text = "Overwrite it"
        '
        'chkShowHeadings
        '
        Me.chkShowHeadings.Location = New System.Drawing.Point(12, 362)
        Me.chkShowHeadings.Name = "chkShowHeadings"
        Me.chkShowHeadings.Size = New System.Drawing.Size(150, 22)
        Me.chkShowHeadings.TabIndex = 17
        Me.chkShowHeadings.Text = "Show headings"
        Me.chkShowHeadings.Checked = True
        '
        'chkDataFormatting
        '
        Me.chkDataFormatting.Location = New System.Drawing.Point(170, 362)
        Me.chkDataFormatting.Name = "chkDataFormatting"
        Me.chkDataFormatting.Size = New System.Drawing.Size(150, 22)
        Me.chkDataFormatting.TabIndex = 18
        Me.chkDataFormatting.Text = "Format the data"
        Me.chkDataFormatting.Checked = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(352, 388)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 19
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(433, 388)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 20
        Me.cmdCancel.Text = "Cancel"
        '
        'frmZenvaNix
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(520, 420)
        Me.Controls.Add(Me.lblFeed)
        Me.Controls.Add(Me.cboFeeds)
        Me.Controls.Add(Me.lblAvailable)
        Me.Controls.Add(Me.lstbAvailable)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdSeparator)
        Me.Controls.Add(Me.lblSelected)
        Me.Controls.Add(Me.lstbSelected)
        Me.Controls.Add(Me.lblFirstSymLoc)
        Me.Controls.Add(Me.txtFirstSymLoc)
        Me.Controls.Add(Me.grpLayout)
        Me.Controls.Add(Me.grpOverride)
        Me.Controls.Add(Me.chkShowHeadings)
        Me.Controls.Add(Me.chkDataFormatting)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmZenvaNix"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ZenvaNix Data Request"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFeed As System.Windows.Forms.Label
    Friend WithEvents cboFeeds As System.Windows.Forms.ComboBox
    Friend WithEvents lblAvailable As System.Windows.Forms.Label
    Friend WithEvents lstbAvailable As System.Windows.Forms.ListBox
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents cmdSeparator As System.Windows.Forms.Button
    Friend WithEvents lblSelected As System.Windows.Forms.Label
    Friend WithEvents lstbSelected As System.Windows.Forms.ListBox
    Friend WithEvents lblFirstSymLoc As System.Windows.Forms.Label
    Friend WithEvents txtFirstSymLoc As System.Windows.Forms.TextBox
    Friend WithEvents grpLayout As System.Windows.Forms.GroupBox
    Friend WithEvents optInColumns As System.Windows.Forms.RadioButton
    Friend WithEvents optInRows As System.Windows.Forms.RadioButton
    Friend WithEvents grpOverride As System.Windows.Forms.GroupBox
    Friend WithEvents optNoRangeOverride As System.Windows.Forms.RadioButton
    Friend WithEvents optRangeOverride As System.Windows.Forms.RadioButton
    Friend WithEvents chkShowHeadings As System.Windows.Forms.CheckBox
    Friend WithEvents chkDataFormatting As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
