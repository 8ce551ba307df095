''' <summary>
''' Verifies the addresses of a range through the address service and writes the chosen fields
''' beside it, a column per field under the field's name.
''' </summary>
Public Class frmVerifyAddress

    ''' <summary>
    ''' True only once cmdOK_Click has written every result; cmdCancel_Click sets it False, and
    ''' closing the form any other way leaves it unchanged.
    ''' </summary>
    Public CreateUndo As Boolean

    Private ReadOnly _ExcelApp As Excel._Application
    Private ReadOnly _Username As String
    Private ReadOnly _Password As String

    Public Sub New(ByVal ExcelApp As Excel._Application, ByVal Username As String, ByVal Password As String)
        InitializeComponent()
        _ExcelApp = ExcelApp
        ' Both credentials are kept as returned by Common.DecryptString with
        ' Common.SystemPassCode, and they are passed to every DataService call the form makes.
        _Username = Common.DecryptString(Username, Common.SystemPassCode)
        _Password = Common.DecryptString(Password, Common.SystemPassCode)
    End Sub

    Private Sub frmVerifyAddress_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            txtAddressRange.Text = CStr(_ExcelApp.ActiveCell.Address)
            ' Each FieldName becomes a checkable item, and that text is later passed unchanged to
            ' GetAddressField. If the service call fails, the form still opens with the fields
            ' added so far.
            For Each field As DataRow In New DataService.DataFeeds().GetAddressFields(_Username, _Password).Rows
                lstFields.Items.Add(field("FieldName").ToString)
            Next
        Catch ex As Exception
            MessageBox.Show("ZenvaNix.AddressVerification: " & ex.Message, "Unable To Complete Request", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If Not CBool(Common.TestAddress(_ExcelApp, txtAddressRange.Text)) OrElse lstFields.CheckedItems.Count = 0 Then
            MessageBox.Show("Please give the cells that hold the addresses, such as A2:A20, and check at least one field.", "Missing Required Data", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Try
            Dim addresses As Excel.Range = _ExcelApp.Range(txtAddressRange.Text)
            Dim sheet = addresses.Worksheet
            ' Output starts to the right of the range. For A2:A20, lastColumn is 1, so the first
            ' field goes to column B.
            Dim lastColumn As Integer = addresses.Column + addresses.Columns.Count - 1
            Dim points As New List(Of String)
            For row As Integer = addresses.Row To addresses.Row + addresses.Rows.Count - 1
                Dim current As Integer = row
                ' Reads the trimmed display text of a cell in this row, through current, a
                ' per-iteration copy of row, so an empty cell gives "".
                Dim text = Function(column As Integer) Trim(CStr(sheet.Cells(current, column).Text))
                ' Only the first comma becomes ";". For example, "1 Main St, Springfield, IL" is
                ' sent as "1 Main St;Springfield, IL", and a text without a comma is sent as it
                ' is.
                If optOneCell.Checked Then
                    Dim address As String = text(addresses.Column)
                    Dim comma As Integer = address.IndexOf(","c)
                    points.Add(If(comma < 0, address, address.Substring(0, comma) & ";" & address.Substring(comma + 1).Trim))
                Else
                    ' Four cells per row. For example, "1 Main St", "Springfield", "IL" and
                    ' "62701" give "1 Main St;Springfield IL 62701"; empty cells still leave their
                    ' spaces.
                    points.Add(text(addresses.Column) & ";" & text(addresses.Column + 1) & " " & text(addresses.Column + 2) & " " & text(addresses.Column + 3))
                    ' So in this mode A2:A20 writes from column E, past the fourth address column.
                    lastColumn = Math.Max(lastColumn, addresses.Column + 3)
                End If
            Next

            Dim result As DataSet = New DataService.Utilities().VerifyAddress(_Username, _Password, points, False)
            ' The usage counters in Common keep their earlier values when the reply's UsageRange
            ' is "CACHED".
            If result.Tables(0).Rows(0)("UsageRange").ToString <> "CACHED" Then
                Common.DataPlan_Limit = CLng(result.Tables(0).Rows(0)("DataPlanLimit"))
                Common.Total_Used = CLng(result.Tables(0).Rows(0)("TotalUsed"))
                Common.Total_Remaining = CLng(result.Tables(0).Rows(0)("TotalRemaining"))
            End If

            Dim fields = lstFields.CheckedItems.Cast(Of String).ToList
            For f As Integer = 0 To fields.Count - 1
                ' The field name is written as a heading in the row above the addresses, so a
                ' range that starts in row 1 gets no heading.
                If addresses.Row > 1 Then sheet.Cells(addresses.Row - 1, lastColumn + 1 + f) = fields(f)
                ' Rows of the second table are placed by position, the i-th beside the i-th
                ' address row, so that table's row count decides how many rows are written.
                For i As Integer = 0 To result.Tables(1).Rows.Count - 1
                    Dim verified As DataRow = result.Tables(1).Rows(i)
                    ' A non-empty error_message fills every field column of its row, and an empty
                    ' field value is written as "N/A".
                    Dim value As String = verified("error_message").ToString
                    If value.Length = 0 Then value = XLLModule1.XLLContainer.GetAddressField(fields(f), verified)
                    sheet.Cells(addresses.Row + i, lastColumn + 1 + f) = If(String.IsNullOrEmpty(value), "N/A", value)
                Next
            Next

            CreateUndo = True
            Me.DialogResult = DialogResult.OK
            Me.Close()
        Catch ex As Exception
            ' After a failure the form stays open, and any cells already written are kept.
            MessageBox.Show("ZenvaNix.AddressVerification: " & ex.Message, "Unable To Complete Request", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        CreateUndo = False
        Me.Close()
    End Sub

End Class
