''' <summary>
''' Tells how to use ZenvaNix; shown at load when ShowInstructionsAtStartup is set.
''' </summary>
Public Class frmInstallInstructions

End Class
