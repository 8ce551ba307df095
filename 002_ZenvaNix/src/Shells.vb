Public Class frmZenvaNix
    Inherits Form
    Public FeedType As String
    Public FirstSymbolLocation As String
    Public Cancel As Boolean = True
    Public AppERR As Boolean
    Public DataFeeds As DataTable
    Friend txtFirstSymLoc As New TextBox
    Friend lstbSelected As New ListBox
    Friend optInColumns As New RadioButton
    Friend optNoRangeOverride As New RadioButton
    Friend optRangeOverride As New RadioButton
    Friend chkShowHeadings As New CheckBox
    Friend chkDataFormatting As New CheckBox
    Public Sub New(ByVal ExcelApp As Object, ByVal DataFeeds As DataTable, ByVal FeedType As String, ByVal LastRequest As LastRequest)
    End Sub
End Class
Public Class frmVerifyAddress
    Inherits Form
    Public CreateUndo As Boolean
    Public Sub New(ByVal ExcelApp As Object, ByVal Username As String, ByVal Password As String)
    End Sub
End Class
Public Class frmInsertCFData
    Inherits Form
    Public CreateUndo As Boolean
    Public FeedType As String
    Public Sub New(ByVal ExcelApp As Object, ByVal Username As String, ByVal Password As String, ByVal FeedType As String)
    End Sub
End Class
Public Class frmRegistration
    Inherits Form
    Public Sub New(ByVal x As Boolean)
    End Sub
End Class
