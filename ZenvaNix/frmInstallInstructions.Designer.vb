<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInstallInstructions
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
        Me.txtInstructions = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtInstructions
        '
        Me.txtInstructions.Location = New System.Drawing.Point(12, 12)
        Me.txtInstructions.Name = "txtInstructions"
        Me.txtInstructions.Size = New System.Drawing.Size(436, 190)
        Me.txtInstructions.TabIndex = 0
        Me.txtInstructions.Multiline = True
        Me.txtInstructions.ReadOnly = True
        Me.txtInstructions.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtInstructions.Text = "ZenvaNix fills your worksheet with postal data and verifies addresses." & vbCrLf & vbCrLf & "1. Enter the data items you need (ZIP+4 codes, Canadian postal codes) in a column or a row of the worksheet." & vbCrLf & "2. Select the first item and click ZenvaNix on the ZenvaNix tab; choose the data feed and its fields, then OK." & vbCrLf & "3. To verify addresses, select them and click Verify Address." & vbCrLf & "4. The worksheet functions JALRARENData and JALRARENAddressVerification bring the same data into formulas." & vbCrLf & vbCrLf & "License, Data Usage and Settings show your account, your data plan and the add-in's options."
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(373, 213)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(75, 25)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.DialogResult = System.Windows.Forms.DialogResult.OK
        '
        'frmInstallInstructions
        '
        Me.AcceptButton = Me.cmdOK
        Me.ClientSize = New System.Drawing.Size(460, 250)
        Me.Controls.Add(Me.txtInstructions)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInstallInstructions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ZenvaNix Instructions"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtInstructions As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
End Class
