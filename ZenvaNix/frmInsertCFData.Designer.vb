<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInsertCFData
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
        Me.lblField = New System.Windows.Forms.Label
        Me.cboFields = New System.Windows.Forms.ComboBox
        Me.lblDataRange = New System.Windows.Forms.Label
        Me.txtDataRange = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblFeed
        '
        Me.lblFeed.Location = New System.Drawing.Point(12, 15)
        Me.lblFeed.Name = "lblFeed"
        Me.lblFeed.Size = New System.Drawing.Size(110, 20)
        Me.lblFeed.TabIndex = 0
        Me.lblFeed.Text = "Data feed:"
        '
        'cboFeeds
        '
        Me.cboFeeds.Location = New System.Drawing.Point(130, 12)
        Me.cboFeeds.Name = "cboFeeds"
        Me.cboFeeds.Size = New System.Drawing.Size(258, 21)
        Me.cboFeeds.TabIndex = 1
        Me.cboFeeds.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblField
        '
        Me.lblField.Location = New System.Drawing.Point(12, 45)
        Me.lblField.Name = "lblField"
        Me.lblField.Size = New System.Drawing.Size(110, 20)
        Me.lblField.TabIndex = 2
        Me.lblField.Text = "Field:"
        '
        'cboFields
        '
        Me.cboFields.Location = New System.Drawing.Point(130, 42)
        Me.cboFields.Name = "cboFields"
        Me.cboFields.Size = New System.Drawing.Size(258, 21)
        Me.cboFields.TabIndex = 3
        Me.cboFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'lblDataRange
        '
        Me.lblDataRange.Location = New System.Drawing.Point(12, 75)
        Me.lblDataRange.Name = "lblDataRange"
        Me.lblDataRange.Size = New System.Drawing.Size(110, 20)
        Me.lblDataRange.TabIndex = 4
        Me.lblDataRange.Text = "Data items (cells):"
        '
        'txtDataRange
        '
        Me.txtDataRange.Location = New System.Drawing.Point(130, 72)
        Me.txtDataRange.Name = "txtDataRange"
        Me.txtDataRange.Size = New System.Drawing.Size(258, 20)
        Me.txtDataRange.TabIndex = 5
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(232, 135)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(313, 135)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 7
        Me.cmdCancel.Text = "Cancel"
        '
        'frmInsertCFData
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(400, 170)
        Me.Controls.Add(Me.lblFeed)
        Me.Controls.Add(Me.cboFeeds)
        Me.Controls.Add(Me.lblField)
        Me.Controls.Add(Me.cboFields)
        Me.Controls.Add(Me.lblDataRange)
        Me.Controls.Add(Me.txtDataRange)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInsertCFData"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Insert ZenvaNix Data"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblFeed As System.Windows.Forms.Label
    Friend WithEvents cboFeeds As System.Windows.Forms.ComboBox
    Friend WithEvents lblField As System.Windows.Forms.Label
    Friend WithEvents cboFields As System.Windows.Forms.ComboBox
    Friend WithEvents lblDataRange As System.Windows.Forms.Label
    Friend WithEvents txtDataRange As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
