' Stand-in for Excel's formula engine (Microsoft.Office.Interop.Excel): numbers, "text", TRUE/FALSE, references (B2, $B$2,
' Sheet1!B2, 'My sheet'!B2), blocks (A1:B5), + - * / ^, unary minus, parentheses and calls of registered functions.
Friend Class Formula
    Private Shared ReadOnly Reference As New Regex("\G(?:(?:'(?:[^']|'')+'|[A-Za-z_][\w.]*)!)?\$?[A-Za-z]{1,3}\$?\d+(?::\$?[A-Za-z]{1,3}\$?\d+)?(?![\w.(!])")
    Private Shared ReadOnly Number As New Regex("\G(?:\d+\.?\d*|\.\d+)(?:[eE][+-]?\d+)?")
    Private Shared ReadOnly Text As New Regex("\G""((?:[^""]|"""")*)""")
    Private Shared ReadOnly Identifier As New Regex("\G[A-Za-z_][\w.]*")
    Private ReadOnly App As _Application
    Private ReadOnly Sheet As Worksheet
    Private Source As String
    Private Pos As Integer

    Friend Sub New(app As _Application, sheet As Worksheet)
        Me.App = app
        Me.Sheet = sheet
    End Sub

    ''' <summary>The value of a formula such as "=A1*2": a Double, String or Boolean; a failure throws.</summary>
    Friend Function Evaluate(formula As String) As Object
        Source = formula
        Pos = 1
        Dim v = Scalar(Sum())
        If Peek() Then Throw New FormatException(formula)
        Return If(v, 0.0)
    End Function

    Private Function Sum() As Object
        Dim v = Product()
        ' Only + and - are read at this level, so &, = and the other comparisons end the
        ' expression early; Evaluate then throws and the cell becomes #VALUE!, whereas Excel
        ' evaluates them.
        Do While Peek("+"c, "-"c)
            Dim op = Source(Pos)
            Pos += 1
            Dim a = ToNumber(v), b = ToNumber(Product())
            v = Finite(If(op = "+"c, a + b, a - b))
        Loop
        Return v
    End Function

    Private Function Product() As Object
        Dim v = Power()
        Do While Peek("*"c, "/"c)
            Dim op = Source(Pos)
            Pos += 1
            Dim a = ToNumber(v), b = ToNumber(Power())
            ' A division by zero, or any result that is not a finite number, throws here and so
            ' turns the cell into #VALUE!, where Excel shows #DIV/0! or #NUM!.
            v = Finite(If(op = "*"c, a * b, a / b))
        Loop
        Return v
    End Function

    ''' <summary>As in Excel, negation binds tighter than ^ (-2^2 is 4) and ^ runs left to right.</summary>
    Private Function Power() As Object
        Dim v = Unary()
        Do While Peek("^"c)
            Pos += 1
            Dim a = ToNumber(v)
            v = Finite(Math.Pow(a, ToNumber(Unary())))
        Loop
        Return v
    End Function

    Private Function Unary() As Object
        If Peek("-"c) Then
            Pos += 1
            Return -ToNumber(Unary())
        ElseIf Peek("+"c) Then
            Pos += 1
            Return Unary()
        End If
        Return Primary()
    End Function

    Private Function Primary() As Object
        If Not Peek() Then Throw New FormatException(Source)
        If Peek("("c) Then
            Pos += 1
            Dim v = Sum()
            Expect(")"c)
            Return v
        End If
        Dim m = Number.Match(Source, Pos)
        If m.Success Then
            Pos += m.Length
            Return Double.Parse(m.Value, CultureInfo.InvariantCulture)
        End If
        m = Text.Match(Source, Pos)
        If m.Success Then
            Pos += m.Length
            Return m.Groups(1).Value.Replace("""""", """")
        End If
        m = Reference.Match(Source, Pos)
        If m.Success Then
            Pos += m.Length
            Return Sheet.Book.Resolve(m.Value, Sheet)
        End If
        m = Identifier.Match(Source, Pos)
        If Not m.Success Then Throw New FormatException(Source)
        Pos += m.Length
        If Peek("("c) Then
            Pos += 1
            Return [Call](m.Value)
        End If
        If m.Value.Equals("TRUE", StringComparison.OrdinalIgnoreCase) Then Return True
        If m.Value.Equals("FALSE", StringComparison.OrdinalIgnoreCase) Then Return False
        Throw New FormatException(Source)
    End Function

    ''' <summary>Arguments are separated by ',' or ';'; missing ones, trailing ones too, are Missing.Value.</summary>
    Private Function [Call](name As String) As Object
        Dim f As Tuple(Of String(), Func(Of Object(), Object)) = Nothing
        ' An unknown function name throws here and so gives #VALUE!, where Excel shows #NAME?.
        If Not App.Functions.TryGetValue(name, f) Then Throw New MissingMemberException(name)
        Dim args As New List(Of Object)
        If Peek(")"c) Then
            Pos += 1
        Else
            Do
                args.Add(If(Peek(","c, ";"c, ")"c), Missing.Value, Argument(Sum())))
                Expect(","c, ";"c, ")"c)
            Loop Until Source(Pos - 1) = ")"c
        End If
        If args.Count > f.Item1.Length Then Throw New ArgumentException("Too many arguments for " & name)
        Do While args.Count < f.Item1.Length
            args.Add(Missing.Value)
        Loop
        Dim result = f.Item2(args.ToArray())
        If TypeOf result Is [Enum] Then Throw New ArgumentException(name & " gave an error value")
        If result Is Nothing OrElse TypeOf result Is String OrElse TypeOf result Is Boolean Then Return result
        Return CDbl(result)
    End Function

    ''' <summary>A cell's value, or a block's values as a 0-based Object(,) (row, column), as the registered functions index it.</summary>
    Private Function Argument(v As Object) As Object
        Dim r = TryCast(v, Range)
        If r Is Nothing OrElse r.Count = 1 Then Return Scalar(v)
        Dim a = r.Rects(0)
        Dim block(a.Rows - 1, a.Columns - 1) As Object
        For i = 0 To a.Rows - 1
            For j = 0 To a.Columns - 1
                block(i, j) = Read(r.Sheet, a.Row + i, a.Column + j)
            Next
        Next
        Return block
    End Function

    Private Function Scalar(v As Object) As Object
        Dim r = TryCast(v, Range)
        If r Is Nothing Then Return v
        If r.Count <> 1 Then Throw New ArgumentException("A block of cells where one value is wanted")
        Return Read(r.Sheet, r.Row, r.Column)
    End Function

    ''' <summary>A cell's value, its formula evaluated first if pending; an error or a circular reference throws.</summary>
    Private Function Read(sheet As Worksheet, row As Integer, column As Integer) As Object
        Dim c = sheet.Find(row, column)
        If c Is Nothing Then Return Nothing
        If c.Busy Then Throw New InvalidOperationException("Circular reference")
        App.Evaluate(sheet, Worksheet.Key(row, column))
        If TypeOf c.Value Is XlCVError Then Throw New InvalidOperationException("#VALUE!")
        Return c.Value
    End Function

    Private Function ToNumber(v As Object) As Double
        v = Scalar(v)
        If v Is Nothing Then Return 0
        If TypeOf v Is Boolean Then Return If(CBool(v), 1, 0)
        If TypeOf v Is String Then Return Double.Parse(CStr(v), CultureInfo.CurrentCulture)
        Return CDbl(v)
    End Function

    Private Shared Function Finite(d As Double) As Double
        If Double.IsNaN(d) OrElse Double.IsInfinity(d) Then Throw New ArithmeticException("Not a finite number")
        Return d
    End Function

    ''' <summary>Skips blanks; True when a character follows (one of chars, if any are given).</summary>
    Private Function Peek(ParamArray chars() As Char) As Boolean
        Do While Pos < Source.Length AndAlso Char.IsWhiteSpace(Source(Pos))
            Pos += 1
        Loop
        Return Pos < Source.Length AndAlso (chars.Length = 0 OrElse chars.Contains(Source(Pos)))
    End Function

    Private Sub Expect(ParamArray chars() As Char)
        If Not Peek(chars) Then Throw New FormatException(Source)
        Pos += 1
    End Sub
End Class
