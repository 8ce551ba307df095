Public Class frmRegistration
    Inherits Form
    Public Sub New(ByVal x As Boolean)
    End Sub
End Class
