<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVerifyAddress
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
        Me.lblAddressRange = New System.Windows.Forms.Label
        Me.txtAddressRange = New System.Windows.Forms.TextBox
        Me.grpLayout = New System.Windows.Forms.GroupBox
        Me.optOneCell = New System.Windows.Forms.RadioButton
        Me.optColumns = New System.Windows.Forms.RadioButton
        Me.lblFields = New System.Windows.Forms.Label
        Me.lstFields = New System.Windows.Forms.CheckedListBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblAddressRange
        '
        Me.lblAddressRange.Location = New System.Drawing.Point(12, 15)
        Me.lblAddressRange.Name = "lblAddressRange"
        Me.lblAddressRange.Size = New System.Drawing.Size(130, 20)
        Me.lblAddressRange.TabIndex = 0
        Me.lblAddressRange.Text = "Addresses (cells):"
        '
        'txtAddressRange
        '
        Me.txtAddressRange.Location = New System.Drawing.Point(150, 12)
        Me.txtAddressRange.Name = "txtAddressRange"
        Me.txtAddressRange.Size = New System.Drawing.Size(258, 20)
        Me.txtAddressRange.TabIndex = 1
        '
        'grpLayout
        '
        Me.grpLayout.Controls.Add(Me.optOneCell)
        Me.grpLayout.Controls.Add(Me.optColumns)
        Me.grpLayout.Location = New System.Drawing.Point(12, 40)
        Me.grpLayout.Name = "grpLayout"
        Me.grpLayout.Size = New System.Drawing.Size(396, 70)
        Me.grpLayout.TabIndex = 2
        Me.grpLayout.Text = "Each address is"
        '
        'optOneCell
        '
        Me.optOneCell.Location = New System.Drawing.Point(10, 18)
        Me.optOneCell.Name = "optOneCell"
        Me.optOneCell.Size = New System.Drawing.Size(376, 22)
        Me.optOneCell.TabIndex = 3
        Me.optOneCell.Text = "In one cell: street, city state zip"
        Me.optOneCell.Checked = True
        '
        'optColumns
        '
        Me.optColumns.Location = New System.Drawing.Point(10, 42)
        Me.optColumns.Name = "optColumns"
        Me.optColumns.Size = New System.Drawing.Size(376, 22)
        Me.optColumns.TabIndex = 4
        Me.optColumns.Text = "In four columns: street, city, state, ZIP"
        '
        'lblFields
        '
        Me.lblFields.Location = New System.Drawing.Point(12, 118)
        Me.lblFields.Name = "lblFields"
        Me.lblFields.Size = New System.Drawing.Size(396, 20)
        Me.lblFields.TabIndex = 5
        Me.lblFields.Text = "Fields to add beside the addresses:"
        '
        'lstFields
        '
        Me.lstFields.Location = New System.Drawing.Point(12, 138)
        Me.lstFields.Name = "lstFields"
        Me.lstFields.Size = New System.Drawing.Size(396, 150)
        Me.lstFields.TabIndex = 6
        Me.lstFields.CheckOnClick = True
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(252, 298)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 7
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(333, 298)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 8
        Me.cmdCancel.Text = "Cancel"
        '
        'frmVerifyAddress
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(420, 330)
        Me.Controls.Add(Me.lblAddressRange)
        Me.Controls.Add(Me.txtAddressRange)
        Me.Controls.Add(Me.grpLayout)
        Me.Controls.Add(Me.lblFields)
        Me.Controls.Add(Me.lstFields)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVerifyAddress"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Verify Address"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblAddressRange As System.Windows.Forms.Label
    Friend WithEvents txtAddressRange As System.Windows.Forms.TextBox
    Friend WithEvents grpLayout As System.Windows.Forms.GroupBox
    Friend WithEvents optOneCell As System.Windows.Forms.RadioButton
    Friend WithEvents optColumns As System.Windows.Forms.RadioButton
    Friend WithEvents lblFields As System.Windows.Forms.Label
    Friend WithEvents lstFields As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
