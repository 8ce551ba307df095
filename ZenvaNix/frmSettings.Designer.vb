<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSettings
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
        Me.chkUseUndoAndRedoFeature = New System.Windows.Forms.CheckBox
        Me.chkShowInstructionsAtStartup = New System.Windows.Forms.CheckBox
        Me.chkCheckForUpdate = New System.Windows.Forms.CheckBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'chkUseUndoAndRedoFeature
        '
        Me.chkUseUndoAndRedoFeature.Location = New System.Drawing.Point(12, 12)
        Me.chkUseUndoAndRedoFeature.Name = "chkUseUndoAndRedoFeature"
        Me.chkUseUndoAndRedoFeature.Size = New System.Drawing.Size(300, 22)
        Me.chkUseUndoAndRedoFeature.TabIndex = 0
        Me.chkUseUndoAndRedoFeature.Text = "Use the Undo and Redo feature"
        '
        'chkShowInstructionsAtStartup
        '
        Me.chkShowInstructionsAtStartup.Location = New System.Drawing.Point(12, 40)
        Me.chkShowInstructionsAtStartup.Name = "chkShowInstructionsAtStartup"
        Me.chkShowInstructionsAtStartup.Size = New System.Drawing.Size(300, 22)
        Me.chkShowInstructionsAtStartup.TabIndex = 1
        Me.chkShowInstructionsAtStartup.Text = "Show the instructions when Excel starts"
        '
        'chkCheckForUpdate
        '
        Me.chkCheckForUpdate.Location = New System.Drawing.Point(12, 68)
        Me.chkCheckForUpdate.Name = "chkCheckForUpdate"
        Me.chkCheckForUpdate.Size = New System.Drawing.Size(300, 22)
        Me.chkCheckForUpdate.TabIndex = 2
        Me.chkCheckForUpdate.Text = "Check for updates now"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(162, 110)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 3
        Me.cmdOK.Text = "OK"
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(243, 110)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 25)
        Me.cmdCancel.TabIndex = 4
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'frmSettings
        '
        Me.AcceptButton = Me.cmdOK
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(330, 150)
        Me.Controls.Add(Me.chkUseUndoAndRedoFeature)
        Me.Controls.Add(Me.chkShowInstructionsAtStartup)
        Me.Controls.Add(Me.chkCheckForUpdate)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSettings"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ZenvaNix Settings"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkUseUndoAndRedoFeature As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowInstructionsAtStartup As System.Windows.Forms.CheckBox
    Friend WithEvents chkCheckForUpdate As System.Windows.Forms.CheckBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
End Class
