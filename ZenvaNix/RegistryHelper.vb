Imports Microsoft.Win32
''' <summary>
''' Settings live as string values under one key in the current user's hive, so each Windows user
''' keeps separate settings.
''' </summary>
Public Class RegistryHelper

    Private Const ZenvaNixKey As String = "SOFTWARE\JALRARENTechnologies\ZenvaNix"

    ''' <summary>
    ''' Create a new value for ShowInstructionsAtStartup IF One Doesn't already exist
    ''' </summary>
    Public Shared Sub SetInstructions()
        Dim o As RegistryKey = Registry.CurrentUser.OpenSubKey(ZenvaNixKey, True)
        ' The value is written only when absent, so a choice the user already saved is kept.
        If o.GetValue("ShowInstructionsAtStartup") Is Nothing Then
            o.SetValue("ShowInstructionsAtStartup", "1", RegistryValueKind.String)
        End If
        o.Close()
    End Sub


    ''' <summary>
    ''' Initialize Needed Keys. ShowInstructionsAtStartup and UseUndoAndRedoFeature
    ''' are created if they don't exist yet
    ''' </summary>
    Public Shared Function InitValues() As Boolean
        Dim Success As Boolean = True

        Try
            Dim CDXSKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ZenvaNixKey, True)

            ' OpenSubKey returns Nothing when the key does not exist yet; creating it here lets
            ' the first run write the defaults.
            If CDXSKey Is Nothing Then
                CDXSKey = Registry.CurrentUser.CreateSubKey(ZenvaNixKey, RegistryKeyPermissionCheck.ReadWriteSubTree)
            End If

            'Keys To Create
            If CDXSKey.GetValue("ShowInstructionsAtStartup") Is Nothing Then
                ' Both defaults are the string "False" and are set only when missing, so rerunning
                ' keeps saved values.
                CDXSKey.SetValue("ShowInstructionsAtStartup", "False", RegistryValueKind.String)
            End If
            If CDXSKey.GetValue("UseUndoAndRedoFeature") Is Nothing Then
                CDXSKey.SetValue("UseUndoAndRedoFeature", "False", RegistryValueKind.String)
            End If
            CDXSKey.Close()
        Catch ex As Exception
            ' Any exception, such as denied registry access, is reported only by returning False.
            Success = False
        End Try
        Return Success
    End Function


    ''' <summary>
    ''' Reads the 'OPEN' value of the Excel options key for each Office version,
    ''' which Excel uses to store locations of udfs
    ''' </summary>
    Public Shared Function UdfRegistration(ByVal applicationPath As String) As Boolean
        Dim Success As Boolean = True
        Try
            ' Office major versions 9 through 15 are checked; a version without an options key is
            ' skipped.
            For MajVersionCount As Integer = 9 To 15
                Dim udfKeyFolderString As String = _
                    "SOFTWARE\MICROSOFT\OFFICE\" & MajVersionCount & ".0\EXCEL\OPTIONS\"
                Dim udfKey As RegistryKey = Registry.CurrentUser.OpenSubKey(udfKeyFolderString, True)

                If udfKey IsNot Nothing Then

                    For i As Integer = 1 To 1000
                        Dim udfLocation As String = CStr(udfKey.GetValue("OPEN", ""))

                        'Intentionally Blank, this is a software issue
                        'deals with the registry entry for 'OPEN' located at 'SOFTWARE\MICROSOFT\OFFICE\12.0\EXCEL\OPTIONS
                        'which excel uses to store locations of udfs

                    Next
                    udfKey.Close()
                End If
            Next

        Catch ex As Exception
            Success = False
        End Try

        Return Success
    End Function

    Public Shared Function SetValue(ByVal RegKey As String, ByVal RegValue As String) As Boolean
        Dim Success As Boolean = True
        Try
            Dim JALRARENKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ZenvaNixKey, True)

            If JALRARENKey Is Nothing Then
                JALRARENKey = Registry.CurrentUser.CreateSubKey(ZenvaNixKey, RegistryKeyPermissionCheck.ReadWriteSubTree)
            End If

            JALRARENKey.SetValue(RegKey, RegValue)
            JALRARENKey.Close()
        Catch ex As Exception
            Success = False
        End Try
        Return Success
    End Function


    Public Shared Function GetValue(ByVal RegKey As String) As String
        Dim Result As String = ""
        Try
            Dim JALRARENKey As RegistryKey = Registry.CurrentUser.OpenSubKey(ZenvaNixKey, True)

            ' A read also creates the key when it is missing.
            If JALRARENKey Is Nothing Then
                JALRARENKey = Registry.CurrentUser.CreateSubKey(ZenvaNixKey, RegistryKeyPermissionCheck.ReadWriteSubTree)
            End If

            Result = CStr(JALRARENKey.GetValue(RegKey, ""))
            JALRARENKey.Close()
        Catch ex As Exception
            ' Any failure returns the literal "Error", while a missing value returns an empty
            ' string.
            Result = "Error"
        End Try
        Return Result
    End Function

End Class
