Imports System.Management

''' <summary>
''' Builds a machine-bound key code from the volume serial number of drive C:, read through the WMI
''' Win32_LogicalDisk class, and encrypts it with Common.EncryptString under a fixed passphrase. On
''' any error it shows a message box and returns an empty string.
''' </summary>
Public Class KeycodeHelper
    Public Shared Function GetKeyCode(ByVal Username As String) As String
        Try
            Dim serialNumber As String = String.Empty
            Using mc As New ManagementClass("\\" & Environment.MachineName & "\root\cimv2:Win32_LogicalDisk")
                For Each mo As ManagementBaseObject In mc.GetInstances
                    If mo("DeviceID").ToString = "C:" Then
                        serialNumber = mo("VolumeSerialNumber")
                        Exit For
                    End If
                Next
            End Using
            Return Common.EncryptString(serialNumber, "<KEYCODE_PASS_PHRASE>")
        Catch ex As Exception
            MessageBox.Show("ZenvaNix.GetKeyCode: " & ex.Message, "Unable To Complete Request", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return String.Empty
        End Try
    End Function
End Class
