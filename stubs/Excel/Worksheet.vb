' Stand-in for Excel's Workbooks, Workbook, Sheets and Worksheet (Microsoft.Office.Interop.Excel): sheets of cells in memory.
Public Class Workbooks
    Implements IEnumerable
    Friend ReadOnly List As New List(Of Workbook)

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    ''' <summary>Index: a 1-based number or the book's name.</summary>
    Default Public ReadOnly Property Item(Index As Object) As Workbook
        Get
            Return Lookup(List, Index, Function(b) b.Name)
        End Get
    End Property

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return List.GetEnumerator()
    End Function
End Class

Public Class Workbook
    Friend ReadOnly App As _Application
    Friend Active As Worksheet
    Friend Created As Integer
    Private Shared ReadOnly SheetPrefix As New Regex("^(?:'((?:[^']|'')+)'!|([^'!]+)!)?(.+)$")

    Friend Sub New(app As _Application, name As String)
        Me.App = app
        Me.Name = name
        Worksheets = New Sheets(Me)
        Worksheets.Add()
    End Sub

    Public ReadOnly Property Name As String
    Public ReadOnly Property Worksheets As Sheets

    Public ReadOnly Property ActiveSheet As Worksheet
        Get
            Return Active
        End Get
    End Property

    ''' <summary>An address such as "A1:B5", "$A$1", "Sheet2!A1:A5,C1:C5" or "'My sheet'!B2"; the sheet defaults to sheet.</summary>
    Friend Function Resolve(address As String, sheet As Worksheet) As Range
        Dim m = SheetPrefix.Match(address.Trim())
        If m.Groups(1).Success Then sheet = Worksheets(m.Groups(1).Value.Replace("''", "'"))
        If m.Groups(2).Success Then sheet = Worksheets(m.Groups(2).Value)
        Return New Range(sheet, m.Groups(3).Value.Split(","c).Select(AddressOf Area).ToArray())
    End Function
End Class

Public Class Sheets
    Implements IEnumerable
    Friend ReadOnly List As New List(Of Worksheet)
    Private ReadOnly Book As Workbook

    Friend Sub New(book As Workbook)
        Me.Book = book
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return List.Count
        End Get
    End Property

    ''' <summary>Index: a 1-based number or the sheet's name.</summary>
    Default Public ReadOnly Property Item(Index As Object) As Worksheet
        Get
            Return Lookup(List, Index, Function(s) s.Name)
        End Get
    End Property

    ''' <summary>As Excel: a new sheet before the active one, which becomes active.</summary>
    Public Function Add() As Worksheet
        Book.Created += 1
        Dim sheet As New Worksheet(Book, "Sheet" & Book.Created)
        List.Insert(Math.Max(0, List.IndexOf(Book.Active)), sheet)
        sheet.Activate()
        Return sheet
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return List.GetEnumerator()
    End Function
End Class

Public Class Worksheet
    Friend Const MaxRows As Integer = 1048576, MaxColumns As Integer = 16384
    Friend ReadOnly Book As Workbook
    ''' <summary>Cells that hold something, by Key(row, column): sorted keys are row by row.</summary>
    Friend ReadOnly Store As New Dictionary(Of Long, Cell)
    Friend Selected, Current As Range

    Friend Sub New(book As Workbook, name As String)
        Me.Book = book
        Me.Name = name
        Current = New Range(Me, 1, 1)
        Selected = Current
    End Sub

    Public Property Name As String

    Public ReadOnly Property Index As Integer
        Get
            Return Book.Worksheets.List.IndexOf(Me) + 1
        End Get
    End Property

    Public ReadOnly Property Parent As Workbook
        Get
            Return Book
        End Get
    End Property

    Public ReadOnly Property Application As Application
        Get
            Return Book.App.Application
        End Get
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Return New Range(Me, 1, 1, MaxRows, MaxColumns)
        End Get
    End Property

    ''' <summary>Cell1: an address such as "A1:B5", or a Range that with Cell2 spans a block.</summary>
    Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
        Get
            If Cell2 Is Nothing Then Return Book.Resolve(CStr(Cell1), Me)
            ' Only the top-left cell of each argument counts here, so Range(A1, B2:C3) gives
            ' A1:B2, and address strings throw an InvalidCastException; Excel spans both ranges
            ' whole (A1:C3) and also takes address strings.
            Dim a As Range = Cell1, b As Range = Cell2
            Dim row = Math.Min(a.Row, b.Row), column = Math.Min(a.Column, b.Column)
            Return New Range(Me, row, column, Math.Max(a.Row, b.Row) - row + 1, Math.Max(a.Column, b.Column) - column + 1)
        End Get
    End Property

    Public Sub Activate()
        Book.Active = Me
    End Sub

    Public Sub Calculate()
        Book.App.Calculate()
    End Sub

    Public Sub Delete()
        Dim list = Book.Worksheets.List
        If list.Count = 1 Then Throw New InvalidOperationException("A workbook must contain at least one worksheet.")
        Dim i = list.IndexOf(Me)
        list.RemoveAt(i)
        If Book.Active Is Me Then Book.Active = list(Math.Min(i, list.Count - 1))
        Book.App.Changed(Me, New Long() {})
    End Sub

    Friend Shared Function Key(row As Integer, column As Integer) As Long
        If row < 1 OrElse row > MaxRows OrElse column < 1 OrElse column > MaxColumns Then Throw New ArgumentOutOfRangeException(NameOf(row))
        Return CLng(row - 1) * MaxColumns + column - 1
    End Function

    Friend Function Find(row As Integer, column As Integer) As Cell
        Dim c As Cell = Nothing
        Store.TryGetValue(Key(row, column), c)
        Return c
    End Function

    ''' <summary>Stores a value; a string that begins with "=" is a formula, one that reads as a number or TRUE/FALSE is that. True for a formula.</summary>
    Friend Function Assign(row As Integer, column As Integer, x As Object) As Boolean
        Dim c = Find(row, column)
        If c Is Nothing Then
            c = New Cell
            Store(Key(row, column)) = c
        End If
        c.Formula = Nothing
        Dim s = TryCast(x, String), d As Double, b As Boolean
        If s IsNot Nothing Then
            If s.StartsWith("=") Then
                c.Formula = s
                c.Value = Nothing
                Return True
            ElseIf s = "" Then
                x = Nothing
            ElseIf Double.TryParse(s, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, d) Then
                x = d
            ElseIf Boolean.TryParse(s, b) Then
                x = b
            End If
        ElseIf x IsNot Nothing AndAlso Not TypeOf x Is Boolean Then
            x = CDbl(x)
        End If
        c.Value = x
        Return False
    End Function
End Class

''' <summary>Value: Double, String, Boolean, Nothing or XlCVError; Formula: Nothing for a constant.</summary>
Friend Class Cell
    Friend Value As Object
    Friend Formula As String
    Friend NumberFormat As String = "General"
    Friend Pending, Busy As Boolean
End Class

''' <summary>A block of cells: top-left Row and Column, and its size.</summary>
Friend Structure Rect
    Friend Row, Column, Rows, Columns As Integer

    Friend Function Contains(r As Integer, c As Integer) As Boolean
        Return r >= Row AndAlso r < Row + Rows AndAlso c >= Column AndAlso c < Column + Columns
    End Function
End Structure

Friend Module Addresses
    Private ReadOnly AreaPattern As New Regex("^\$?([A-Z]{1,3})\$?(\d+)(?::\$?([A-Z]{1,3})\$?(\d+))?$", RegexOptions.IgnoreCase)

    ''' <summary>
    ''' A name that matches no item throws ArgumentException here, and a number out of range throws
    ''' the list's ArgumentOutOfRangeException, unlike Excel, which throws a COMException for both.
    ''' </summary>
    Friend Function Lookup(Of T)(items As List(Of T), index As Object, name As Func(Of T, String)) As T
        If TypeOf index Is String Then
            Dim found = items.FirstOrDefault(Function(x) String.Equals(name(x), CStr(index), StringComparison.OrdinalIgnoreCase))
            If found Is Nothing Then Throw New ArgumentException("Subscript out of range: " & CStr(index))
            Return found
        End If
        Return items(CInt(index) - 1)
    End Function

    ''' <summary>"B2", "$A$1:$B$5", whole columns "A:B" or whole rows "2:5" as a block.</summary>
    Friend Function Area(text As String) As Rect
        text = Regex.Replace(text.Trim(), "^(\$?[A-Z]{1,3}):(\$?[A-Z]{1,3})$", "${1}1:${2}" & Worksheet.MaxRows, RegexOptions.IgnoreCase)
        Dim m = AreaPattern.Match(Regex.Replace(text, "^(\$?\d+):(\$?\d+)$", "A${1}:XFD${2}"))
        ' A defined name reaches this throw in this stub, unlike Excel, which resolves it to the
        ' named range.
        If Not m.Success Then Throw New FormatException("Not a reference: " & text)
        Dim r1 = CInt(m.Groups(2).Value), c1 = ColumnNumber(m.Groups(1).Value), r2 = r1, c2 = c1
        If m.Groups(3).Success Then
            r2 = CInt(m.Groups(4).Value)
            c2 = ColumnNumber(m.Groups(3).Value)
        End If
        Worksheet.Key(r1, c1) ' throws past the edge of a sheet
        Worksheet.Key(r2, c2)
        Return New Rect With {.Row = Math.Min(r1, r2), .Column = Math.Min(c1, c2), .Rows = Math.Abs(r2 - r1) + 1, .Columns = Math.Abs(c2 - c1) + 1}
    End Function

    Friend Function ColumnNumber(letters As String) As Integer
        Dim n = 0
        For Each ch In letters.ToUpperInvariant()
            n = n * 26 + AscW(ch) - 64
        Next
        Return n
    End Function

    Friend Function ColumnLetters(n As Integer) As String
        Dim s = ""
        Do While n > 0
            s = ChrW(65 + (n - 1) Mod 26) & s
            n = (n - 1) \ 26
        Loop
        Return s
    End Function
End Module
