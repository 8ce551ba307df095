' The host example: does Excel's part in starting the add-in, and no more. It creates the
' add-in's modules (the types of the ZenvaNix assembly that derive from the Add-in Express
' modules), loads the XLL module and the add-in into the Excel stand-in, opens a workbook and
' performs actions on it as a user would:
'   ExcelHost BOOK ACTION...
' BOOK is a tab-separated text file (a cell starting with = holds a formula). An ACTION is a cell
' address to select (B2), newworkbook, clickonce (ClickOnce's first-run UI), or the field name of
' an add-in control to click (rbbZenvaNix, cmbtnUndo, cmbtnInsertZenvaNixData, ...). At the end
' the formulas are recalculated, the active sheet is written back to BOOK and printed.
Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports AddinExpress.MSO
Imports Excel = Microsoft.Office.Interop.Excel

Namespace ExcelHost

    Public Class ExcelHost

        Public ReadOnly Property Application As New Excel.Application
        Public ReadOnly Property AddinModule As ADXAddinModule
        Public ReadOnly Property XLLModule As ADXXLLModule
        Public ReadOnly Property ClickOnceModule As ADXClickOnceModule

        Public Sub New()
            Dim addin = GetType(Global.ZenvaNix.AddinModule).Assembly
            AddinModule = CType(Create(addin, GetType(ADXAddinModule)), ADXAddinModule)
            XLLModule = CType(Create(addin, GetType(ADXXLLModule)), ADXXLLModule)
            ClickOnceModule = CType(Create(addin, GetType(ADXClickOnceModule)), ADXClickOnceModule)
        End Sub

        Private Shared Function Create(assembly As Assembly, baseType As Type) As Object
            Return Activator.CreateInstance(assembly.GetTypes().First(Function(t) baseType.IsAssignableFrom(t)))
        End Function

        ''' <summary>
        ''' Loads the XLL module and the add-in, as Excel does when it starts.
        ''' </summary>
        Public Sub Start()
            XLLModule.Connect(Application)
            AddinModule.Connect(Application)
        End Sub

        Public Sub Open(book As String)
            Application.Workbooks.Open(book)
        End Sub

        Public Sub Perform(action As String)
            If Regex.IsMatch(action, "^\$?[A-Za-z]{1,3}\$?\d+$") Then
                Application.Range(action).Select()
            ElseIf action.Equals("newworkbook", StringComparison.OrdinalIgnoreCase) Then
                Dim book = Application.Workbooks.Add()
                For Each events In AddinModule.GetContainer().Components.OfType(Of ADXExcelAppEvents)()
                    events.RaiseNewWorkbook(book)
                Next
            ElseIf action.Equals("clickonce", StringComparison.OrdinalIgnoreCase) Then
                ClickOnceModule.ShowClickOnceCustomUI()
            Else
                Click(action)
            End If
        End Sub

        ''' <summary>
        ''' Clicks the add-in's ribbon or command bar control declared under that field name.
        ''' </summary>
        Public Sub Click(controlName As String)
            Dim member = AddinModule.GetType().GetProperty(controlName, BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.IgnoreCase)
            If member Is Nothing Then Throw New ArgumentException("The add-in has no control " & controlName)
            Dim control = member.GetValue(AddinModule)
            If TypeOf control Is ADXRibbonButton Then
                CType(control, ADXRibbonButton).PerformClick()
            Else
                CType(control, ADXCommandBarButton).PerformClick()
            End If
        End Sub

        ''' <summary>
        ''' Recalculates, then writes the active sheet to BOOK (a formula where a cell holds one)
        ''' and returns its calculated text, row by row.
        ''' </summary>
        Public Function Finish(book As String) As String()
            Application.Calculate()
            Dim sheet = Application.ActiveSheet
            Dim used = sheet.UsedRange
            Dim row = Function(r As Integer, read As Func(Of Excel.Range, Object)) String.Join(ControlChars.Tab,
                Enumerable.Range(1, used.Columns.Count).Select(Function(c) CStr(read(CType(sheet.Cells(r, c), Excel.Range))))).TrimEnd(ControlChars.Tab)
            Dim rows = Enumerable.Range(1, used.Rows.Count)
            File.WriteAllLines(book, rows.Select(Function(r) row(r, Function(cell) cell.Formula)))
            Return rows.Select(Function(r) row(r, Function(cell) cell.Text)).ToArray()
        End Function

        Public Shared Function Main(args As String()) As Integer
            If args.Length = 0 Then
                Console.Error.WriteLine("usage: ExcelHost BOOK [ACTION...]")
                Return 2
            End If
            Dim host As New ExcelHost
            host.Start()
            host.Open(args(0))
            For Each action In args.Skip(1)
                host.Perform(action)
            Next
            For Each line In host.Finish(args(0))
                Console.WriteLine(line)
            Next
            Return 0
        End Function

    End Class

End Namespace
