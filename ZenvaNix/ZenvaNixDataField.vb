''' <summary>
''' Describes one selectable result field by display name, field name and ID; ToString returns the
''' display name, so lists that show the object show that name.
''' </summary>
Public Class ZenvaNixDataField

    Public Property FieldDisplayName() As String = ""
    Public Property FieldName() As String = ""
    Public Property FieldID() As String = ""

    Public Sub New()

    End Sub

    Public Sub New(ByVal FieldDisplayName As String, ByVal FieldName As String, ByVal fID As String)
        Me.FieldDisplayName = FieldDisplayName
        Me.FieldName = FieldName
        Me.FieldID = fID
    End Sub

    Public Overrides Function ToString() As String
        Return FieldDisplayName
    End Function
End Class
