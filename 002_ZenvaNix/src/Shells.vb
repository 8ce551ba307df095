Public Class frmVerifyAddress
    Inherits Form
    Public CreateUndo As Boolean
    Public Sub New(ByVal ExcelApp As Object, ByVal Username As String, ByVal Password As String)
    End Sub
End Class
Public Class frmRegistration
    Inherits Form
    Public Sub New(ByVal x As Boolean)
    End Sub
End Class
