''' <summary>
''' Shows the undo/redo and startup-instructions options stored in the registry and writes them back
''' on OK as "True" or "False". The update-check choice is not stored; it is only passed back to the
''' caller through CheckForUpdate.
''' </summary>
Public Class frmSettings

    ''' <summary>
    ''' True when the user asked for an update check on OK.
    ''' </summary>
    Public CheckForUpdate As Boolean

    Private Sub frmSettings_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        chkUseUndoAndRedoFeature.Checked = IsSet(RegistryHelper.GetValue("UseUndoAndRedoFeature"))
        chkShowInstructionsAtStartup.Checked = IsSet(RegistryHelper.GetValue("ShowInstructionsAtStartup"))
    End Sub

    ''' <summary>
    ''' Reads "True" or "false" in any case, or "1", as set; any other value, including Nothing,
    ''' reads as not set.
    ''' </summary>
    Private Shared Function IsSet(ByVal value As String) As Boolean
        Dim result As Boolean = False
        Boolean.TryParse(value, result)
        Return result OrElse value = "1"
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        RegistryHelper.SetValue("UseUndoAndRedoFeature", chkUseUndoAndRedoFeature.Checked.ToString)
        RegistryHelper.SetValue("ShowInstructionsAtStartup", chkShowInstructionsAtStartup.Checked.ToString)
        CheckForUpdate = chkCheckForUpdate.Checked
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

End Class
