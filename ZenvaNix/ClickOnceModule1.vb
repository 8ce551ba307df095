Imports System.Windows.Forms
Imports AddinExpress.MSO
Imports ZenvaNix.ZenvaNixData

<System.Runtime.InteropServices.ComVisible(False)> _
Public Class ClickOnceModule1
  Inherits ADXClickOnceModule

#Region " Component Designer generated code "

  Private components As System.ComponentModel.IContainer

  Private Sub InitializeComponent()
    Me.components = New System.ComponentModel.Container()

    Me.ModuleName = "ClickOnceModule1"

  End Sub

#End Region

#Region " Add-in Express automatic code "

  Public Sub New()
    MyBase.New()

    '
    ' Required by ADX Framework for .NET Connect; 
    ' Do not remove it, change it or move it on the Connect method
    '
    InitializeComponent()
  End Sub

#End Region


  ''' <summary>
  ''' Intializes data feed from JALRAREN on startup of Clickonce add-in and shows frmRegistration if necessary.
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub ClickOnceModule1_OnShowClickOnceCustomUI(ByVal sender As System.Object, ByVal e As AddinExpress.MSO.ADXClickOnceUIEventArgs) Handles MyBase.OnShowClickOnceCustomUI
    Try
      ' Load the stored values first so the SetValue calls below act on the current settings.
      RegistryHelper.InitValues()
      ' Stays False unless registration succeeds or the registration dialog was shown, so a
      ' trial-ended or not-activated start skips the instructions.
      RegistryHelper.SetValue("ShowInstructionsAtStartup", "False")
      RegistryHelper.SetValue("JALRARENCanadianData", "")
      RegistryHelper.SetValue("JALRARENTigerData", "")
      RegistryHelper.SetValue("JALRARENZip4Data", "")
      Dim result As ZenvaNixLoginResponse = Data.CheckRegistration()
      ' A failure reason not listed below leaves the spreadsheet program unstarted.
      If result.Response = ResponseValues.Failed Then
        Dim reason As String = result.Reason
        Select Case reason
          Case "Not Registered", "Bad Username"
            Using frmRegistration As New frmRegistration(True)
              ' Display the form as modal
              frmRegistration.StartPosition = FormStartPosition.CenterScreen
              ' ShowDialog blocks, so the flag is set and the spreadsheet program starts only
              ' after the form closes.
              frmRegistration.ShowDialog()
              RegistryHelper.SetValue("ShowInstructionsAtStartup", "True")
              Process.Start("Excel.exe")
            End Using
          Case "Trial Period Ended", "Not-Activated"
            Process.Start("Excel.exe")
        End Select
      Else
        RegistryHelper.SetValue("ShowInstructionsAtStartup", "True")
        Process.Start("Excel.exe")
      End If
    Catch ex As Exception

    End Try

  End Sub

End Class
