' Stand-in for Excel, the host program, which can't be had here (there is no COM). It holds
' workbooks, sheets and cells with their values, formulas and the formatting the add-in sets
' (kept, not drawn), saves and opens workbooks as plain text (tab-separated rows, a "#sheet NAME"
' line before each sheet; a cell starting with = holds a formula), and calculates formulas that
' call the worksheet functions an XLL module registered (RegisterFunction). Only the members the
' add-in calls are here, and those the host needs to run it.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

    Public Enum XlMousePointer
        xlDefault = -4143
        xlWait = 2
    End Enum

    Public Enum XlSaveAsAccessMode
        xlNoChange = 1
    End Enum

    Public Enum XlUnderlineStyle
        xlUnderlineStyleNone = -4142
    End Enum

    Public Enum XlLineStyle
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlBordersIndex
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
    End Enum

    Public Enum XlReferenceStyle
        xlA1 = 1
        xlR1C1 = -4150
    End Enum

    Public Enum XlEnableCancelKey
        xlDisabled = 0
        xlErrorHandler = 2
    End Enum

    Public Class _Application

        Private ReadOnly _functions As New Dictionary(Of String, Func(Of Object(), Object))(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly _workbooks As Workbooks
        Private ReadOnly _commandBars As New Microsoft.Office.Core.CommandBars
        Friend _activeWorkbook As Workbook

        Public Sub New()
            _workbooks = New Workbooks(Me)
        End Sub

        Public Property Cursor As XlMousePointer = XlMousePointer.xlDefault
        Public Property ScreenUpdating As Boolean = True
        Public Property DisplayAlerts As Boolean = True
        Public Property DisplayStatusBar As Boolean = True
        Public Property StatusBar As Object = False
        Public Property EnableCancelKey As XlEnableCancelKey = XlEnableCancelKey.xlDisabled
        Public Property CutCopyMode As Object = False

        Public ReadOnly Property Version As String
            Get
                ' Always "16.0" in this stub, whatever version an installed Excel would report.
                Return "16.0"
            End Get
        End Property

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _workbooks
            End Get
        End Property

        Public ReadOnly Property CommandBars As Microsoft.Office.Core.CommandBars
            Get
                Return _commandBars
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return _activeWorkbook
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return If(_activeWorkbook Is Nothing, Nothing, _activeWorkbook.ActiveSheet)
            End Get
        End Property

        Public ReadOnly Property ActiveCell As Range
            Get
                Return If(ActiveSheet Is Nothing, Nothing, ActiveSheet.ActiveCell)
            End Get
        End Property

        ''' <summary>
        ''' A reference such as B2, $B$2:$B$9 or Sheet1!B2, on the active sheet unless it names one.
        ''' </summary>
        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim text As String = CStr(Cell1)
                Dim sheet As Worksheet = ActiveSheet
                If text.Contains("!") Then
                    sheet = CType(_activeWorkbook.Worksheets(text.Substring(0, text.LastIndexOf("!"c)).Trim("'"c)), Worksheet)
                    text = text.Substring(text.LastIndexOf("!"c) + 1)
                End If
                Return sheet.Range(text, Cell2)
            End Get
        End Property

        ''' <summary>
        ''' Evaluates a formula without its =, on the active sheet.
        ''' </summary>
        Public Function Evaluate(Name As Object) As Object
            ' This stub understands only literals, references and calls of registered functions,
            ' with no operators or built-in functions: Evaluate("1+2") returns 1 here, where Excel
            ' returns 3.
            Return New FormulaEngine(Me, ActiveSheet).Evaluate(CStr(Name))
        End Function

        ''' <summary>
        ''' Converts the R1C1 references of a formula (RnCn, RnCn:RnCn) to absolute A1 references.
        ''' </summary>
        Public Function ConvertFormula(Formula As Object, FromReferenceStyle As Object, Optional ToReferenceStyle As Object = Nothing,
                                       Optional ToAbsolute As Object = Nothing, Optional RelativeTo As Object = Nothing) As Object
            If CInt(FromReferenceStyle) = XlReferenceStyle.xlA1 Then Return Formula
            ' Only absolute RnCn references are converted, and always to absolute A1 (R2C3 gives
            ' $C$2). ToReferenceStyle, ToAbsolute and RelativeTo are ignored, and relative forms
            ' such as R[1]C are left as they are, unlike Excel.
            Return Regex.Replace(CStr(Formula), "R(\d+)C(\d+)", Function(m) "$" & CellAddress.ColumnName(CInt(m.Groups(2).Value)) & "$" & m.Groups(1).Value, RegexOptions.IgnoreCase)
        End Function

        ''' <summary>
        ''' Registers a worksheet function, as an XLL does when it is loaded.
        ''' </summary>
        Public Sub RegisterFunction(name As String, fn As Func(Of Object(), Object))
            _functions(name) = fn
        End Sub

        Friend Function FindFunction(name As String) As Func(Of Object(), Object)
            Dim fn As Func(Of Object(), Object) = Nothing
            _functions.TryGetValue(name, fn)
            Return fn
        End Function

        ''' <summary>
        ''' Recalculates every formula of every open workbook.
        ''' </summary>
        Public Sub Calculate()
            ' Each sheet is recalculated once, its formulas in row order, without Excel's
            ' dependency ordering. A formula that reads a cell filled by a later formula therefore
            ' sees that cell's older value.
            For Each book As Workbook In _workbooks
                For Each sheet As Worksheet In book.Worksheets
                    sheet.Calculate()
                Next
            Next
        End Sub

    End Class

    Public Class Application
        Inherits _Application
    End Class

    Public Class Workbooks
        Implements IEnumerable

        Private ReadOnly _app As _Application
        Private ReadOnly _items As New List(Of Workbook)
        Private _created As Integer

        Friend Sub New(app As _Application)
            _app = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Workbook
            Get
                Return Lookup(_items, Index, Function(w) w.Name)
            End Get
        End Property

        ''' <summary>
        ''' An item by its name (any case) or its 1-based position, as Excel's collections find them.
        ''' </summary>
        Friend Shared Function Lookup(Of T)(items As List(Of T), index As Object, name As Func(Of T, String)) As T
            If TypeOf index Is String Then
                Dim found = items.FirstOrDefault(Function(item) String.Equals(name(item), CStr(index), StringComparison.OrdinalIgnoreCase))
                If found Is Nothing Then Throw New ArgumentException("Subscript out of range: " & CStr(index))
                Return found
            End If
            ' An index outside 1 to Count throws the list's ArgumentOutOfRangeException here,
            ' rather than Excel's "Subscript out of range" error.
            Return items(CInt(index) - 1)
        End Function

        Public Function Add() As Workbook
            _created += 1
            ' A new workbook here always has exactly one sheet, Sheet1, while in Excel the count
            ' follows its sheets-in-new-workbook setting.
            Dim book As New Workbook(_app, "Book" & _created)
            book.Worksheets.Add("Sheet1")
            _items.Add(book)
            book.Activate()
            Return book
        End Function

        ''' <summary>
        ''' Opens a workbook file; a workbook already open from that file is read from it again.
        ''' </summary>
        Public Function Open(Filename As String) As Workbook
            Dim path As String = IO.Path.GetFullPath(Filename)
            Dim book = _items.FirstOrDefault(Function(w) w.FullName = path)
            If book Is Nothing Then
                book = New Workbook(_app, IO.Path.GetFileName(path))
                _items.Add(book)
            End If
            book.Load(path)
            book.Activate()
            Return book
        End Function

        Friend Sub Remove(book As Workbook)
            _items.Remove(book)
            If _app._activeWorkbook Is book Then _app._activeWorkbook = _items.LastOrDefault()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.ToList().GetEnumerator()
        End Function

    End Class

    Public Class Workbook

        Friend ReadOnly App As _Application
        Private ReadOnly _sheets As Sheets
        Private _name As String
        Private _fullName As String
        Friend _activeSheet As Worksheet

        Friend Sub New(app As _Application, name As String)
            Me.App = app
            _name = name
            _sheets = New Sheets(Me)
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property FullName As String
            Get
                Return _fullName
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return _sheets
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return _activeSheet
            End Get
        End Property

        Public Sub Activate()
            App._activeWorkbook = Me
        End Sub

        ''' <summary>
        ''' Writes the workbook to Filename, which becomes its name.
        ''' </summary>
        Public Sub SaveAs(Optional Filename As Object = Nothing, Optional FileFormat As Object = Nothing, Optional Password As Object = Nothing,
                          Optional WriteResPassword As Object = Nothing, Optional ReadOnlyRecommended As Object = Nothing,
                          Optional CreateBackup As Object = Nothing, Optional AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange)
            ' FileFormat, the passwords and the other options are ignored, and the file is always
            ' the text form. Values are written as text, so after Open a saved number such as 3.5
            ' comes back as the String "3.5".
            Dim path As String = IO.Path.GetFullPath(CStr(Filename))
            Dim text As New StringBuilder
            For Each sheet As Worksheet In _sheets
                text.Append("#sheet ").Append(sheet.Name).Append(vbLf)
                For Each row In sheet.ToRows()
                    text.Append(row).Append(vbLf)
                Next
            Next
            File.WriteAllText(path, text.ToString())
            _fullName = path
            _name = IO.Path.GetFileName(path)
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing)
            ' Only a workbook that was already saved or opened from a file is written. A new one,
            ' or any workbook when SaveChanges is left out, closes unsaved without the prompt
            ' Excel may show.
            If SaveChanges IsNot Nothing AndAlso CBool(SaveChanges) AndAlso _fullName IsNot Nothing Then SaveAs(_fullName)
            App.Workbooks.Remove(Me)
        End Sub

        ''' <summary>
        ''' Reads the sheets from a file; a file without "#sheet" lines holds one sheet, Sheet1.
        ''' </summary>
        Friend Sub Load(path As String)
            _sheets.Clear()
            Dim sheet As Worksheet = Nothing
            Dim row As Integer = 0
            For Each line In File.ReadAllLines(path)
                If line.StartsWith("#sheet ") Then
                    sheet = _sheets.Add(line.Substring(7))
                    row = 0
                    Continue For
                End If
                If sheet Is Nothing Then sheet = _sheets.Add("Sheet1")
                row += 1
                sheet.SetRow(row, line.Split(ControlChars.Tab))
            Next
            If sheet Is Nothing Then _sheets.Add("Sheet1")
            _activeSheet = CType(_sheets(1), Worksheet)
            _fullName = path
            _name = IO.Path.GetFileName(path)
        End Sub

    End Class

    Public Class Sheets
        Implements IEnumerable

        Private ReadOnly _book As Workbook
        Private ReadOnly _items As New List(Of Worksheet)

        Friend Sub New(book As Workbook)
            _book = book
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                Return Workbooks.Lookup(_items, Index, Function(sheet) sheet.Name)
            End Get
        End Property

        Friend Function Add(name As String) As Worksheet
            Dim sheet As New Worksheet(_book, name)
            _items.Add(sheet)
            If _book._activeSheet Is Nothing Then _book._activeSheet = sheet
            Return sheet
        End Function

        Friend Sub Clear()
            _items.Clear()
            _book._activeSheet = Nothing
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.ToList().GetEnumerator()
        End Function

    End Class

    Friend Class Cell
        Public Value As Object
        Public Formula As String
        Public ReadOnly Formats As New Dictionary(Of String, Object)
    End Class

    Public Class Worksheet

        Friend Const MaxRows As Integer = 1048576
        Friend Const MaxColumns As Integer = 16384
        Friend ReadOnly Book As Workbook
        Friend ReadOnly CellMap As New SortedDictionary(Of Long, Cell)
        Friend ReadOnly RowHeights As New Dictionary(Of Integer, Object)
        Friend ReadOnly ColumnWidths As New Dictionary(Of Integer, Object)
        Friend _activeCell As Range

        Friend Sub New(book As Workbook, name As String)
            Me.Book = book
            Me.Name = name
            _activeCell = New Range(Me, 1, 1, 1, 1)
        End Sub

        Public Property Name As String
        Public Property ProtectContents As Boolean

        Public ReadOnly Property ActiveCell As Range
            Get
                Return _activeCell
            End Get
        End Property

        ''' <summary>
        ''' Reads the cell at RowIndex, ColumnIndex as a Range; assigning to it sets the cell's
        ''' value, or its formula when the text starts with =.
        ''' </summary>
        Public Property Cells(RowIndex As Object, ColumnIndex As Object) As Object
            Get
                ' Both indexes go through CInt, so Cells(1, "A"), which Excel accepts, throws
                ' here.
                Return New Range(Me, CInt(RowIndex), CInt(ColumnIndex), CInt(RowIndex), CInt(ColumnIndex))
            End Get
            Set(value As Object)
                CType(Cells(RowIndex, ColumnIndex), Range).Value = value
            End Set
        End Property

        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim first = CellAddress.Parse(CStr(Cell1))
                If Cell2 IsNot Nothing Then
                    Dim last = CellAddress.Parse(CStr(Cell2))
                    Return New Range(Me, first(0), first(1), last(2), last(3))
                End If
                Return New Range(Me, first(0), first(1), first(2), first(3))
            End Get
        End Property

        Public ReadOnly Property Rows(RowIndex As Object) As Range
            Get
                Return New Range(Me, CInt(RowIndex), 1, CInt(RowIndex), MaxColumns)
            End Get
        End Property

        Public ReadOnly Property Columns(ColumnIndex As Object) As Range
            Get
                Return New Range(Me, 1, CInt(ColumnIndex), MaxRows, CInt(ColumnIndex))
            End Get
        End Property

        Public Sub Activate()
            Book.Activate()
            Book._activeSheet = Me
        End Sub

        ''' <summary>
        ''' From A1 to the last row and column that hold a cell.
        ''' </summary>
        Public ReadOnly Property UsedRange As Range
            Get
                If CellMap.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
                ' Always starts at A1, unlike Excel, whose used range starts at the first used
                ' cell; cells that only carry formatting count too. Row and column come from the
                ' key: C5 is 5*16385+3 = 81928, which gives row 81928 \ 16385 = 5 and column 81928
                ' Mod 16385 = 3.
                Return New Range(Me, 1, 1, CInt(CellMap.Keys.Max() \ (MaxColumns + 1)), CellMap.Keys.Max(Function(k) CInt(k Mod (MaxColumns + 1))))
            End Get
        End Property

        Public Sub Protect(Optional Password As Object = Nothing)
            ' The password is ignored and only ProtectContents is set; later writes to cells are
            ' not blocked, unlike on a protected Excel sheet.
            ProtectContents = True
        End Sub

        Friend Shared Function Key(row As Integer, column As Integer) As Long
            Return CLng(row) * (MaxColumns + 1) + column
        End Function

        Friend Function GetCell(row As Integer, column As Integer, create As Boolean) As Cell
            Dim found As Cell = Nothing
            If Not CellMap.TryGetValue(Key(row, column), found) AndAlso create Then
                found = New Cell
                CellMap(Key(row, column)) = found
            End If
            Return found
        End Function

        Friend Sub SetRow(row As Integer, values As String())
            For column = 1 To values.Length
                If values(column - 1).Length > 0 Then
                    Dim cell = GetCell(row, column, True)
                    ' Every loaded value stays a String, whereas Excel would read "12" as the
                    ' number 12.
                    If values(column - 1).StartsWith("=") Then cell.Formula = values(column - 1) Else cell.Value = values(column - 1)
                End If
            Next
        End Sub

        ''' <summary>
        ''' The sheet as tab-separated rows, a formula where a cell holds one, else its text.
        ''' </summary>
        Friend Function ToRows() As List(Of String)
            Dim rows As New List(Of String)
            If CellMap.Count = 0 Then Return rows
            Dim lastRow = CInt(CellMap.Keys.Max() \ (MaxColumns + 1))
            Dim lastColumn = CellMap.Keys.Max(Function(k) CInt(k Mod (MaxColumns + 1)))
            For row = 1 To lastRow
                Dim values As New List(Of String)
                For column = 1 To lastColumn
                    Dim cell = GetCell(row, column, False)
                    Dim text As String = If(cell Is Nothing, "", If(cell.Formula, Global.Microsoft.Office.Interop.Excel.Range.TextOf(cell.Value)))
                    values.Add(text.Replace(ControlChars.Tab, " "c).Replace(vbCr, " ").Replace(vbLf, " "))
                Next
                rows.Add(String.Join(ControlChars.Tab, values).TrimEnd(ControlChars.Tab))
            Next
            Return rows
        End Function

        ''' <summary>
        ''' Calculates each formula in row order; an array result fills the cells below and to the
        ''' right of the formula, as a dynamic array spills.
        ''' </summary>
        Friend Sub Calculate()
            For Each entry In CellMap.Where(Function(e) e.Value.Formula IsNot Nothing).ToList()
                Dim row = CInt(entry.Key \ (MaxColumns + 1))
                Dim column = CInt(entry.Key Mod (MaxColumns + 1))
                Dim result = New FormulaEngine(Book.App, Me).Evaluate(entry.Value.Formula.Substring(1))
                Dim values = TryCast(result, Array)
                If values Is Nothing OrElse values.Rank <> 2 Then
                    entry.Value.Value = result
                    Continue For
                End If
                For r = 0 To values.GetLength(0) - 1
                    For c = 0 To values.GetLength(1) - 1
                        Dim target = GetCell(row + r, column + c, True)
                        ' Occupied non-formula cells are overwritten without the #SPILL! error
                        ' Excel shows, and cells left over from an earlier, larger result are not
                        ' cleared.
                        If r = 0 AndAlso c = 0 OrElse target.Formula Is Nothing Then
                            target.Value = values.GetValue(r + values.GetLowerBound(0), c + values.GetLowerBound(1))
                        End If
                    Next
                Next
            Next
        End Sub

    End Class

    Public Class Range

        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly Top, Left, Bottom, Right As Integer
        Friend _countBy As Integer

        Friend Sub New(sheet As Worksheet, top As Integer, left As Integer, bottom As Integer, right As Integer)
            Me.Sheet = sheet
            Me.Top = Math.Min(top, bottom)
            Me.Left = Math.Min(left, right)
            Me.Bottom = Math.Max(top, bottom)
            Me.Right = Math.Max(left, right)
            If Me.Top < 1 OrElse Me.Left < 1 OrElse Me.Bottom > Worksheet.MaxRows OrElse Me.Right > Worksheet.MaxColumns Then
                Throw New ArgumentException("Application-defined or object-defined error")
            End If
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return Top
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return Left
            End Get
        End Property

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return Sheet
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, Top, Left, Bottom, Right) With {._countBy = 1}
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, Top, Left, Bottom, Right) With {._countBy = 2}
            End Get
        End Property

        ''' <summary>
        ''' The number of cells; of rows or of columns when read through Rows or Columns.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return If(_countBy = 1, Bottom - Top + 1, If(_countBy = 2, Right - Left + 1, (Bottom - Top + 1) * (Right - Left + 1)))
            End Get
        End Property

        ''' <summary>
        ''' One cell's value, or a 1-based two-dimensional array for several cells. Assigning a
        ''' text that starts with = enters a formula, which is calculated at once.
        ''' </summary>
        Public Property Value As Object
            Get
                If Top = Bottom AndAlso Left = Right Then
                    Dim cell = Sheet.GetCell(Top, Left, False)
                    Return If(cell Is Nothing, Nothing, cell.Value)
                End If
                Dim values = Array.CreateInstance(GetType(Object), {Bottom - Top + 1, Right - Left + 1}, {1, 1})
                For r = Top To Bottom
                    For c = Left To Right
                        Dim cell = Sheet.GetCell(r, c, False)
                        values.SetValue(If(cell Is Nothing, Nothing, cell.Value), r - Top + 1, c - Left + 1)
                    Next
                Next
                Return values
            End Get
            Set(value As Object)
                ' Values are stored as given. A String such as "12" stays text, where Excel would
                ' store the number 12, and an array assigned to several cells is put whole into
                ' each cell instead of being spread over them.
                For r = Top To Bottom
                    For c = Left To Right
                        Dim cell = Sheet.GetCell(r, c, True)
                        Dim text = TryCast(value, String)
                        If text IsNot Nothing AndAlso text.StartsWith("=") Then
                            cell.Formula = text
                        Else
                            cell.Formula = Nothing
                            cell.Value = value
                        End If
                    Next
                Next
                If TypeOf value Is String AndAlso CStr(value).StartsWith("=") Then Sheet.Calculate()
            End Set
        End Property

        Public Property Formula As Object
            Get
                Dim cell = Sheet.GetCell(Top, Left, False)
                Return If(cell Is Nothing, "", If(cell.Formula, TextOf(cell.Value)))
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        Public ReadOnly Property Text As Object
            Get
                Dim cell = Sheet.GetCell(Top, Left, False)
                ' Gives the raw value in invariant culture, ignoring NumberFormat and column
                ' width: 0.5 formatted as "0%" reads "0.5" here and "50%" in Excel.
                Return If(cell Is Nothing, "", TextOf(cell.Value))
            End Get
        End Property

        Friend Shared Function TextOf(value As Object) As String
            If value Is Nothing Then Return ""
            If TypeOf value Is Boolean Then Return If(CBool(value), "TRUE", "FALSE")
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function

        Public ReadOnly Property Address(Optional RowAbsolute As Object = Nothing, Optional ColumnAbsolute As Object = Nothing,
                                         Optional ReferenceStyle As Object = Nothing, Optional External As Object = Nothing,
                                         Optional RelativeTo As Object = Nothing) As String
            Get
                Dim rowAbs = Flag(RowAbsolute, True), columnAbs = Flag(ColumnAbsolute, True)
                ' R1C1 references are always absolute here, even when RowAbsolute or
                ' ColumnAbsolute is False, where Excel writes relative forms such as R[1]C[1].
                Dim r1c1 = ReferenceStyle IsNot Nothing AndAlso ReferenceStyle IsNot Missing.Value AndAlso CInt(ReferenceStyle) = XlReferenceStyle.xlR1C1
                Dim one = Function(r As Integer, c As Integer) If(r1c1, "R" & r & "C" & c,
                    If(columnAbs, "$", "") & CellAddress.ColumnName(c) & If(rowAbs, "$", "") & r)
                Dim text = one(Top, Left)
                If Bottom <> Top OrElse Right <> Left Then text &= ":" & one(Bottom, Right)
                ' The external prefix is never quoted, while Excel quotes book and sheet names
                ' that need it, such as names containing spaces.
                If Flag(External, False) Then text = "[" & Sheet.Book.Name & "]" & Sheet.Name & "!" & text
                Return text
            End Get
        End Property

        Private Shared Function Flag(value As Object, byDefault As Boolean) As Boolean
            If value Is Nothing OrElse value Is Missing.Value Then Return byDefault
            Return CBool(value)
        End Function

        Public Sub [Select]()
            Activate()
        End Sub

        Public Sub Activate()
            Sheet.Activate()
            Sheet._activeCell = New Range(Sheet, Top, Left, Top, Left)
        End Sub

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Borders(Index As Object) As Border
            Get
                Return New Border(Me, CInt(Index))
            End Get
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Return GetFormat("HorizontalAlignment")
            End Get
            Set(value As Object)
                SetFormat("HorizontalAlignment", value)
            End Set
        End Property

        Public Property VerticalAlignment As Object
            Get
                Return GetFormat("VerticalAlignment")
            End Get
            Set(value As Object)
                SetFormat("VerticalAlignment", value)
            End Set
        End Property

        Public Property WrapText As Object
            Get
                Return GetFormat("WrapText")
            End Get
            Set(value As Object)
                SetFormat("WrapText", value)
            End Set
        End Property

        Public Property Orientation As Object
            Get
                Return GetFormat("Orientation")
            End Get
            Set(value As Object)
                SetFormat("Orientation", value)
            End Set
        End Property

        Public Property AddIndent As Object
            Get
                Return GetFormat("AddIndent")
            End Get
            Set(value As Object)
                SetFormat("AddIndent", value)
            End Set
        End Property

        Public Property ShrinkToFit As Object
            Get
                Return GetFormat("ShrinkToFit")
            End Get
            Set(value As Object)
                SetFormat("ShrinkToFit", value)
            End Set
        End Property

        Public Property MergeCells As Object
            Get
                Return If(GetFormat("MergeCells"), False)
            End Get
            Set(value As Object)
                SetFormat("MergeCells", value)
            End Set
        End Property

        Public Property NumberFormat As Object
            Get
                Return If(GetFormat("NumberFormat"), "General")
            End Get
            Set(value As Object)
                SetFormat("NumberFormat", value)
            End Set
        End Property

        Public Property RowHeight As Object
            Get
                Dim height As Object = Nothing
                Return If(Sheet.RowHeights.TryGetValue(Top, height), height, 15.0)
            End Get
            Set(value As Object)
                For r = Top To Bottom
                    Sheet.RowHeights(r) = value
                Next
            End Set
        End Property

        Public Property ColumnWidth As Object
            Get
                Dim width As Object = Nothing
                Return If(Sheet.ColumnWidths.TryGetValue(Left, width), width, 8.43)
            End Get
            Set(value As Object)
                For c = Left To Right
                    Sheet.ColumnWidths(c) = value
                Next
            End Set
        End Property

        ''' <summary>
        ''' A formatting value of the range's first cell.
        ''' </summary>
        Friend Function GetFormat(name As String) As Object
            ' When a range has mixed formatting, this stub gives the first cell's value, where
            ' Excel returns Null.
            Dim cell = Sheet.GetCell(Top, Left, False)
            Dim value As Object = Nothing
            If cell IsNot Nothing Then cell.Formats.TryGetValue(name, value)
            Return value
        End Function

        Friend Sub SetFormat(name As String, value As Object, Optional top As Integer = 0, Optional left As Integer = 0, Optional bottom As Integer = 0, Optional right As Integer = 0)
            For r = If(top = 0, Me.Top, top) To If(bottom = 0, Me.Bottom, bottom)
                For c = If(left = 0, Me.Left, left) To If(right = 0, Me.Right, right)
                    Sheet.GetCell(r, c, True).Formats(name) = value
                Next
            Next
        End Sub

    End Class

    Public Class Font

        Private ReadOnly _range As Range

        Friend Sub New(range As Range)
            _range = range
        End Sub

        Public Property FontStyle As Object
            Get
                Return _range.GetFormat("Font.FontStyle")
            End Get
            Set(value As Object)
                _range.SetFormat("Font.FontStyle", value)
            End Set
        End Property

        Public Property Size As Object
            Get
                Return _range.GetFormat("Font.Size")
            End Get
            Set(value As Object)
                _range.SetFormat("Font.Size", value)
            End Set
        End Property

        Public Property Strikethrough As Object
            Get
                Return _range.GetFormat("Font.Strikethrough")
            End Get
            Set(value As Object)
                _range.SetFormat("Font.Strikethrough", value)
            End Set
        End Property

        Public Property Superscript As Object
            Get
                Return _range.GetFormat("Font.Superscript")
            End Get
            Set(value As Object)
                _range.SetFormat("Font.Superscript", value)
            End Set
        End Property

        Public Property Subscript As Object
            Get
                Return _range.GetFormat("Font.Subscript")
            End Get
            Set(value As Object)
                _range.SetFormat("Font.Subscript", value)
            End Set
        End Property

        Public Property OutlineFont As Object
            Get
                Return _range.GetFormat("Font.OutlineFont")
            End Get
            Set(value As Object)
                _range.SetFormat("Font.OutlineFont", value)
            End Set
        End Property

        Public Property Shadow As Object
            Get
                Return _range.GetFormat("Font.Shadow")
            End Get
            Set(value As Object)
                _range.SetFormat("Font.Shadow", value)
            End Set
        End Property

        Public Property Underline As Object
            Get
                Return _range.GetFormat("Font.Underline")
            End Get
            Set(value As Object)
                _range.SetFormat("Font.Underline", value)
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                Return _range.GetFormat("Font.ColorIndex")
            End Get
            Set(value As Object)
                _range.SetFormat("Font.ColorIndex", value)
            End Set
        End Property

    End Class

    ''' <summary>
    ''' One border of a range: an edge is kept on the cells along that edge, inside lines
    ''' (indexes 11 and 12) on every cell.
    ''' </summary>
    Public Class Border

        Private ReadOnly _range As Range
        Private ReadOnly _index As Integer

        Friend Sub New(range As Range, index As Integer)
            _range = range
            _index = index
        End Sub

        Public Property Weight As Object
            Get
                Return _range.GetFormat("Borders(" & _index & ").Weight")
            End Get
            Set(value As Object)
                SetOnEdge("Weight", value)
            End Set
        End Property

        Public Property LineStyle As Object
            Get
                Return _range.GetFormat("Borders(" & _index & ").LineStyle")
            End Get
            Set(value As Object)
                SetOnEdge("LineStyle", value)
            End Set
        End Property

        Private Sub SetOnEdge(name As String, value As Object)
            Dim key = "Borders(" & _index & ")." & name
            Select Case _index
                Case XlBordersIndex.xlEdgeLeft : _range.SetFormat(key, value, right:=_range.Left)
                Case XlBordersIndex.xlEdgeRight : _range.SetFormat(key, value, left:=_range.Right)
                Case XlBordersIndex.xlEdgeTop : _range.SetFormat(key, value, bottom:=_range.Top)
                Case XlBordersIndex.xlEdgeBottom : _range.SetFormat(key, value, top:=_range.Bottom)
                Case Else : _range.SetFormat(key, value)
            End Select
        End Sub

    End Class

    Friend Class CellAddress

        Public Shared Function ColumnName(column As Integer) As String
            Dim name = ""
            While column > 0
                name = ChrW(AscW("A"c) + (column - 1) Mod 26) & name
                column = (column - 1) \ 26
            End While
            Return name
        End Function

        ''' <summary>
        ''' Top, left, bottom and right of an A1 reference such as B2, $B$2 or A1:C9.
        ''' </summary>
        Public Shared Function Parse(text As String) As Integer()
            ' Only single cells and rectangles are accepted; whole columns (A:A), whole rows (1:1)
            ' and defined names, which Excel accepts, throw here.
            Dim match = Regex.Match(text.Trim(), "^\$?([A-Za-z]{1,3})\$?(\d+)(?::\$?([A-Za-z]{1,3})\$?(\d+))?$")
            If Not match.Success Then Throw New ArgumentException("Method 'Range' of object '_Global' failed: " & text)
            Dim left = ColumnNumber(match.Groups(1).Value), top = CInt(match.Groups(2).Value)
            If Not match.Groups(3).Success Then Return {top, left, top, left}
            Return {top, left, CInt(match.Groups(4).Value), ColumnNumber(match.Groups(3).Value)}
        End Function

        Private Shared Function ColumnNumber(letters As String) As Integer
            Dim number = 0
            For Each letter In letters.ToUpperInvariant()
                number = number * 26 + (AscW(letter) - AscW("A"c) + 1)
            Next
            Return number
        End Function

    End Class

    ''' <summary>
    ''' Evaluates a formula: a text in quotes, a number, TRUE or FALSE, a reference (a cell gives
    ''' its value, a range a 0-based two-dimensional array), or a call of a registered worksheet
    ''' function with such arguments (an argument left empty is Missing). An unknown function or
    ''' name gives #NAME?.
    ''' </summary>
    Friend Class FormulaEngine

        Private ReadOnly _app As _Application
        Private ReadOnly _sheet As Worksheet
        Private _text As String
        Private _pos As Integer

        Public Sub New(app As _Application, sheet As Worksheet)
            _app = app
            _sheet = sheet
        End Sub

        Public Function Evaluate(text As String) As Object
            _text = text
            _pos = 0
            Return ReadExpression()
        End Function

        Private Function Peek() As Char
            While _pos < _text.Length AndAlso _text(_pos) = " "c
                _pos += 1
            End While
            Return If(_pos < _text.Length, _text(_pos), ControlChars.NullChar)
        End Function

        Private Function ReadExpression() As Object
            Dim c = Peek()
            If c = ","c OrElse c = ")"c OrElse c = ControlChars.NullChar Then Return Missing.Value
            If c = """"c Then Return ReadString()
            Dim token = Regex.Match(_text.Substring(_pos), "^('[^']+'!|[A-Za-z0-9_.]+!)?[$A-Za-z0-9_.:]+").Value
            _pos += token.Length
            If Peek() = "("c Then Return ReadCall(token)
            Dim number As Double
            If Double.TryParse(token, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then Return number
            If token.Equals("TRUE", StringComparison.OrdinalIgnoreCase) Then Return True
            If token.Equals("FALSE", StringComparison.OrdinalIgnoreCase) Then Return False
            Try
                Return ReadReference(token)
            Catch ex As ArgumentException
                ' An unknown name gives the text "#NAME?" here, not the error value Excel returns.
                Return "#NAME?"
            End Try
        End Function

        Private Function ReadString() As String
            Dim text As New StringBuilder
            _pos += 1
            While _pos < _text.Length
                If _text(_pos) = """"c Then
                    If _pos + 1 < _text.Length AndAlso _text(_pos + 1) = """"c Then
                        text.Append(""""c)
                        _pos += 2
                        Continue While
                    End If
                    _pos += 1
                    Exit While
                End If
                text.Append(_text(_pos))
                _pos += 1
            End While
            Return text.ToString()
        End Function

        Private Function ReadCall(name As String) As Object
            _pos += 1
            Dim args As New List(Of Object)
            If Peek() = ")"c Then
                _pos += 1
            Else
                Do
                    args.Add(ReadExpression())
                    Dim c = Peek()
                    _pos += 1
                    If c <> ","c Then Exit Do
                Loop
            End If
            Dim fn = _app.FindFunction(name)
            If fn Is Nothing Then Return "#NAME?"
            Return fn(args.ToArray())
        End Function

        Private Function ReadReference(token As String) As Object
            Dim sheet = _sheet
            If token.Contains("!") Then
                sheet = CType(_sheet.Book.Worksheets(token.Substring(0, token.LastIndexOf("!"c)).Trim("'"c)), Worksheet)
                token = token.Substring(token.LastIndexOf("!"c) + 1)
            End If
            Dim bounds = CellAddress.Parse(token)
            If bounds(0) = bounds(2) AndAlso bounds(1) = bounds(3) Then
                Dim cell = sheet.GetCell(bounds(0), bounds(1), False)
                Return If(cell Is Nothing OrElse cell.Value Is Nothing, "", cell.Value)
            End If
            Dim values(bounds(2) - bounds(0), bounds(3) - bounds(1)) As Object
            For r = bounds(0) To bounds(2)
                For c = bounds(1) To bounds(3)
                    Dim cell = sheet.GetCell(r, c, False)
                    values(r - bounds(0), c - bounds(1)) = If(cell Is Nothing OrElse cell.Value Is Nothing, "", cell.Value)
                Next
            Next
            Return values
        End Function

    End Class

End Namespace

Namespace Microsoft.Office.Core

    ''' <summary>
    ''' Excel's command bars by name, each with its controls by caption.
    ''' </summary>
    Public Class CommandBars

        Private ReadOnly _bars As New Dictionary(Of String, CommandBar)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(Index As Object) As CommandBar
            Get
                ' An unknown bar name creates an empty bar in this stub, where Excel raises an
                ' error.
                If Not _bars.ContainsKey(CStr(Index)) Then _bars(CStr(Index)) = New CommandBar
                Return _bars(CStr(Index))
            End Get
        End Property

    End Class

    Public Class CommandBar

        Private ReadOnly _controls As New CommandBarControls

        Public ReadOnly Property Controls As CommandBarControls
            Get
                Return _controls
            End Get
        End Property

    End Class

    Public Class CommandBarControls

        Private ReadOnly _controls As New Dictionary(Of String, CommandBarControl)(StringComparer.OrdinalIgnoreCase)

        Default Public ReadOnly Property Item(Index As Object) As CommandBarControl
            Get
                If Not _controls.ContainsKey(CStr(Index)) Then _controls(CStr(Index)) = New CommandBarControl
                Return _controls(CStr(Index))
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Enabled is False only while a cell is being edited, which the stand-in never does.
    ''' </summary>
    Public Class CommandBarControl

        Public Property Enabled As Boolean = True

    End Class

End Namespace
