' Stand-in for Excel's Range and Areas (Microsoft.Office.Interop.Excel): blocks of cells on a worksheet in memory.
Public Class Range
    Implements IEnumerable
    Friend ReadOnly Sheet As Worksheet
    Friend ReadOnly Rects As Rect()
    ''' <summary>What Count counts: 0 cells, 1 rows (Range.Rows), 2 columns (Range.Columns).</summary>
    Private ReadOnly Counts As Integer

    Friend Sub New(sheet As Worksheet, row As Integer, column As Integer, Optional rows As Integer = 1, Optional columns As Integer = 1)
        Me.New(sheet, {New Rect With {.Row = row, .Column = column, .Rows = rows, .Columns = columns}})
    End Sub

    Friend Sub New(sheet As Worksheet, rects As Rect(), Optional counts As Integer = 0)
        Me.Sheet = sheet
        Me.Rects = rects
        Me.Counts = counts
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            If Counts = 1 Then Return Rects(0).Rows
            If Counts = 2 Then Return Rects(0).Columns
            Return CInt(Rects.Sum(Function(a) CLng(a.Rows) * a.Columns))
        End Get
    End Property

    Public ReadOnly Property Rows As Range
        Get
            Return New Range(Sheet, Rects, 1)
        End Get
    End Property

    Public ReadOnly Property Columns As Range
        Get
            Return New Range(Sheet, Rects, 2)
        End Get
    End Property

    Public ReadOnly Property Row As Integer
        Get
            Return Rects(0).Row
        End Get
    End Property

    Public ReadOnly Property Column As Integer
        Get
            Return Rects(0).Column
        End Get
    End Property

    Public ReadOnly Property Areas As Areas
        Get
            Return New Areas(Me)
        End Get
    End Property

    Public ReadOnly Property Cells As Range
        Get
            Return Me
        End Get
    End Property

    Public ReadOnly Property Worksheet As Worksheet
        Get
            Return Sheet
        End Get
    End Property

    ''' <summary>The cell at (RowIndex, ColumnIndex) counted from this range's top-left cell, or the RowIndex-th cell row by row.</summary>
    Default Public ReadOnly Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Range
        Get
            Dim r = CInt(RowIndex) - 1, c As Integer
            If ColumnIndex Is Nothing Then
                c = r Mod Rects(0).Columns
                r \= Rects(0).Columns
            Else
                c = CInt(ColumnIndex) - 1
            End If
            Return New Range(Sheet, Row + r, Column + c)
        End Get
    End Property

    Public ReadOnly Property Address(Optional RowAbsolute As Object = True, Optional ColumnAbsolute As Object = True) As String
        Get
            Dim one = Function(r As Integer, c As Integer) If(CBool(ColumnAbsolute), "$", "") & ColumnLetters(c) & If(CBool(RowAbsolute), "$", "") & r
            Return String.Join(",", Rects.Select(Function(a) one(a.Row, a.Column) & If(a.Rows * a.Columns = 1, "", ":" & one(a.Row + a.Rows - 1, a.Column + a.Columns - 1))))
        End Get
    End Property

    ''' <summary>A cell's value (an error shows as "#VALUE!"); for a block, a 1-based Object(,) as Excel gives.
    ''' Setting it (an Object(,) fills a block) or Formula: a string that begins with "=" is a formula.</summary>
    Public Property Value As Object
        Get
            Dim a = Rects(0)
            If a.Rows = 1 AndAlso a.Columns = 1 Then Return Shown(Sheet.Find(Row, Column))
            Dim v = CType(Array.CreateInstance(GetType(Object), {a.Rows, a.Columns}, {1, 1}), Object(,))
            For i = 1 To a.Rows
                For j = 1 To a.Columns
                    v(i, j) = Shown(Sheet.Find(a.Row + i - 1, a.Column + j - 1))
                Next
            Next
            Return v
        End Get
        Set(value As Object)
            Dim formulas As New List(Of Long)
            Dim block = TryCast(value, Array)
            ' A one-dimensional array is not spread out here: every cell of the range receives the
            ' whole array as its value, whereas Excel fills a row with the array's items.
            If block IsNot Nothing AndAlso block.Rank <> 2 Then block = Nothing
            For Each a In Rects
                For i = 0 To a.Rows - 1
                    For j = 0 To a.Columns - 1
                        Dim x = value
                        If block IsNot Nothing Then
                            ' Cells beyond the given array's size are left as they were, whereas
                            ' Excel fills them with #N/A.
                            If i > block.GetUpperBound(0) - block.GetLowerBound(0) OrElse j > block.GetUpperBound(1) - block.GetLowerBound(1) Then Continue For
                            x = block.GetValue(block.GetLowerBound(0) + i, block.GetLowerBound(1) + j)
                        End If
                        If Sheet.Assign(a.Row + i, a.Column + j, x) Then formulas.Add(Worksheet.Key(a.Row + i, a.Column + j))
                    Next
                Next
            Next
            Sheet.Book.App.Changed(Sheet, formulas)
        End Set
    End Property

    ''' <summary>As Value: this stand-in holds no dates or currency, the values that only Value converts.</summary>
    Public ReadOnly Property Value2 As Object
        Get
            Return Value
        End Get
    End Property

    Public Property Formula As Object
        Get
            Dim c = Sheet.Find(Row, Column)
            If c Is Nothing Then Return ""
            If c.Formula IsNot Nothing Then Return c.Formula
            If TypeOf c.Value Is Double Then Return CDbl(c.Value).ToString("R", CultureInfo.InvariantCulture)
            Return Display(c.Value, "General")
        End Get
        Set(value As Object)
            Me.Value = value
        End Set
    End Property

    Public ReadOnly Property HasFormula As Boolean
        Get
            ' A block that mixes formula cells and plain cells gives False here, whereas Excel
            ' returns Null for such a block.
            For Each cell As Range In Me
                Dim c = Sheet.Find(cell.Row, cell.Column)
                If c Is Nothing OrElse c.Formula Is Nothing Then Return False
            Next
            Return True
        End Get
    End Property

    ''' <summary>The value as NumberFormat shows it: "General", or a .NET-compatible format such as "0.00" or "#,##0".</summary>
    Public ReadOnly Property Text As String
        Get
            ' Only the top-left cell is read, whereas Excel returns Null for a block whose cells
            ' show different texts.
            Dim c = Sheet.Find(Row, Column)
            If c Is Nothing Then Return ""
            Return Display(c.Value, c.NumberFormat)
        End Get
    End Property

    Public Property NumberFormat As Object
        Get
            Dim c = Sheet.Find(Row, Column)
            Return If(c Is Nothing, "General", c.NumberFormat)
        End Get
        Set(value As Object)
            For Each cell As Range In Me
                If Sheet.Find(cell.Row, cell.Column) Is Nothing Then Sheet.Assign(cell.Row, cell.Column, Nothing)
                Sheet.Find(cell.Row, cell.Column).NumberFormat = CStr(value)
            Next
        End Set
    End Property

    ''' <summary>A cell has no defined name here: reading Name fails, as Excel does for a cell without one.</summary>
    Public ReadOnly Property Name As Object
        Get
            Throw New System.Runtime.InteropServices.COMException("The cell has no defined name.", &H800A03EC)
        End Get
    End Property

    ''' <summary>xlCellTypeLastCell: the cell at the sheet's last used row and column.</summary>
    Public Function SpecialCells(Type As XlCellType, Optional Value As Object = Nothing) As Range
        If Type <> XlCellType.xlCellTypeLastCell Then Throw New NotSupportedException(Type.ToString())
        Dim rows = Sheet.Store.Keys.Select(Function(k) CInt(k \ Worksheet.MaxColumns) + 1)
        Dim columns = Sheet.Store.Keys.Select(Function(k) CInt(k Mod Worksheet.MaxColumns) + 1)
        Return New Range(Sheet, rows.DefaultIfEmpty(1).Max(), columns.DefaultIfEmpty(1).Max())
    End Function

    ''' <summary>Makes this the selection of its sheet, with its top-left cell active, and activates the sheet.</summary>
    Public Sub [Select]()
        Sheet.Activate()
        Sheet.Selected = Me
        Sheet.Current = New Range(Sheet, Row, Column)
    End Sub

    ''' <summary>The cells of every area, row by row.</summary>
    Public Iterator Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        For Each a In Rects
            For i = 0 To a.Rows - 1
                For j = 0 To a.Columns - 1
                    Yield New Range(Sheet, a.Row + i, a.Column + j)
                Next
            Next
        Next
    End Function

    Friend Function Contains(key As Long) As Boolean
        Dim r = CInt(key \ Worksheet.MaxColumns) + 1, c = CInt(key Mod Worksheet.MaxColumns) + 1
        Return Rects.Any(Function(a) a.Contains(r, c))
    End Function

    Private Shared Function Shown(c As Cell) As Object
        If c Is Nothing Then Return Nothing
        ' An error reads back as the text "#VALUE!", whereas Excel returns an error code, an Int32
        ' through interop.
        If TypeOf c.Value Is XlCVError Then Return "#VALUE!"
        Return c.Value
    End Function

    Friend Shared Function Display(value As Object, format As String) As String
        If TypeOf value Is XlCVError Then Return "#VALUE!"
        If TypeOf value Is Boolean Then Return If(CBool(value), "TRUE", "FALSE")
        If TypeOf value Is Double Then
            If String.Equals(format, "General", StringComparison.OrdinalIgnoreCase) Then Return CDbl(value).ToString("G10", CultureInfo.CurrentCulture)
            Return Strings.Format(value, format)
        End If
        Return If(TryCast(value, String), "")
    End Function
End Class

Public Class Areas
    Private ReadOnly Owner As Range

    Friend Sub New(owner As Range)
        Me.Owner = owner
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return Owner.Rects.Length
        End Get
    End Property

    Default Public ReadOnly Property Item(Index As Integer) As Range
        Get
            Return New Range(Owner.Sheet, {Owner.Rects(Index - 1)})
        End Get
    End Property
End Class
