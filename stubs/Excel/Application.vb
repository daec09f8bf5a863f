' Stand-in for Excel's Application (Microsoft.Office.Interop.Excel): one workbook in memory, recalculation of its formulas,
' worksheet functions that an add-in registers, the function wizard, InputBox, and Run (no VBA here).
Public MustInherit Class _Application
    Friend ReadOnly Functions As New Dictionary(Of String, Tuple(Of String(), Func(Of Object(), Object)))(StringComparer.OrdinalIgnoreCase)
    Private Mode As XlCalculation = XlCalculation.xlCalculationAutomatic
    Private Calculating As Boolean
    Private Handle As Integer
    Private Window As WinForms.Form

    ''' <summary>Raised after each recalculation.</summary>
    Public Event AfterCalculate()

    Protected Sub New()
        Workbooks.List.Add(New Workbook(Me, "Book1"))
    End Sub

    Public ReadOnly Property Workbooks As New Workbooks
    Public ReadOnly Property WorksheetFunction As New WorksheetFunction
    Public ReadOnly Property Version As String = "16.0"
    Public Property ScreenUpdating As Boolean = True
    Public Property EnableEvents As Boolean = True
    Public Property DisplayAlerts As Boolean = True
    ''' <summary>Excel's main window, over which the add-in shows its progress window: a hidden window of the stand-in's own
    ''' unless the host sets its window's handle (read-only in Excel).</summary>
    Public Property Hwnd As Integer
        Get
            If Handle = 0 Then
                Window = New WinForms.Form
                Handle = Window.Handle.ToInt32()
            End If
            Return Handle
        End Get
        Set(value As Integer)
            Handle = value
        End Set
    End Property
    ''' <summary>The Range whose formula is being evaluated, while a registered function runs.</summary>
    Public ReadOnly Property Caller As Object
    ''' <summary>The macro that Run was last asked to run.</summary>
    Public ReadOnly Property LastRunMacro As String

    Public ReadOnly Property Application As Application
        Get
            Return CType(Me, Application)
        End Get
    End Property

    Public ReadOnly Property ActiveWorkbook As Workbook
        Get
            Return Workbooks(1)
        End Get
    End Property

    Public ReadOnly Property Worksheets As Sheets
        Get
            Return ActiveWorkbook.Worksheets
        End Get
    End Property

    Public ReadOnly Property ActiveSheet As Worksheet
        Get
            Return ActiveWorkbook.ActiveSheet
        End Get
    End Property

    Public ReadOnly Property ActiveCell As Range
        Get
            Return ActiveSheet.Current
        End Get
    End Property

    Public ReadOnly Property Selection As Range
        Get
            Return ActiveSheet.Selected
        End Get
    End Property

    Public ReadOnly Property Dialogs As Dialogs
        Get
            Return New Dialogs(Me)
        End Get
    End Property

    ''' <summary>Automatic recalculates after each change and when it is set back from manual, as Excel does; manual waits for Calculate.</summary>
    Public Property Calculation As XlCalculation
        Get
            Return Mode
        End Get
        Set(value As XlCalculation)
            Dim wasManual = Mode <> XlCalculation.xlCalculationAutomatic
            Mode = value
            If Mode = XlCalculation.xlCalculationAutomatic AndAlso wasManual Then Calculate()
        End Set
    End Property

    Public ReadOnly Property International(Index As XlApplicationInternational) As Object
        Get
            If Index <> XlApplicationInternational.xlListSeparator Then Throw New NotSupportedException(Index.ToString())
            Return CultureInfo.CurrentCulture.TextInfo.ListSeparator
        End Get
    End Property

    ''' <summary>A formula that calls name runs implementation with the evaluated arguments: numbers as Double, strings, booleans,
    ''' a cell's value, a block of cells as a 0-based Object(,), Missing.Value for a missing argument. An XlCVError result or an
    ''' exception makes the cell #VALUE!. The function wizard asks for parameterNames.</summary>
    Public Sub RegisterFunction(name As String, parameterNames As String(), implementation As Func(Of Object(), Object))
        Functions(name) = Tuple.Create(parameterNames, implementation)
    End Sub

    ''' <summary>Re-evaluates every formula of every sheet, row by row; a formula cell that another reads is evaluated first.</summary>
    Public Sub Calculate()
        If Calculating Then Return
        Calculating = True
        Try
            Dim sheets = Workbooks.Cast(Of Workbook).SelectMany(Function(b) b.Worksheets.Cast(Of Worksheet)).ToList()
            For Each sheet In sheets
                For Each c In sheet.Store.Values
                    c.Pending = c.Formula IsNot Nothing
                Next
            Next
            For Each sheet In sheets
                For Each key In sheet.Store.Keys.OrderBy(Function(k) k).ToList()
                    Evaluate(sheet, key)
                Next
            Next
        Finally
            Calculating = False
        End Try
        RaiseEvent AfterCalculate()
    End Sub

    ''' <summary>After a change: automatic recalculates; manual evaluates only the formulas just entered, as Excel does.</summary>
    Friend Sub Changed(sheet As Worksheet, formulas As IEnumerable(Of Long))
        If Calculating Then Return
        If Mode = XlCalculation.xlCalculationAutomatic Then
            Calculate()
        Else
            For Each key In formulas
                sheet.Store(key).Pending = True
                Evaluate(sheet, key)
            Next
        End If
    End Sub

    ''' <summary>Evaluates a pending formula cell, with Caller set to it; a failure makes it #VALUE!.</summary>
    Friend Sub Evaluate(sheet As Worksheet, key As Long)
        Dim c = sheet.Store(key)
        If Not c.Pending Then Return
        c.Pending = False
        c.Busy = True
        Dim saved = _Caller
        _Caller = New Range(sheet, CInt(key \ Worksheet.MaxColumns) + 1, CInt(key Mod Worksheet.MaxColumns) + 1)
        Try
            c.Value = New Formula(Me, sheet).Evaluate(c.Formula)
        Catch
            c.Value = XlCVError.xlErrValue
        Finally
            c.Busy = False
            _Caller = saved
        End Try
    End Sub

    ''' <summary>R1C1 references such as "[Book1]Sheet1!R2C3" to A1 style ("Sheet1!$C$2").</summary>
    Public Function ConvertFormula(Formula As Object, FromReferenceStyle As XlReferenceStyle, Optional ToReferenceStyle As Object = Nothing) As Object
        Dim text = CStr(Formula)
        If ToReferenceStyle Is Nothing OrElse CType(ToReferenceStyle, XlReferenceStyle) = FromReferenceStyle Then Return text
        If FromReferenceStyle <> XlReferenceStyle.xlR1C1 Then Throw New NotSupportedException("A1 to R1C1")
        text = Regex.Replace(text, "\[[^\]]*\]", "")
        Return Regex.Replace(text, "(?<![\w.])R(\d+)C(\d+)(?![\w.])", Function(m) "$" & ColumnLetters(CInt(m.Groups(2).Value)) & "$" & m.Groups(1).Value)
    End Function

    ''' <summary>A small modal dialog; Type 8 asks for an address and returns that Range. Cancel returns False.</summary>
    Public Function InputBox(Prompt As String, Optional Title As Object = Nothing, Optional [Default] As Object = Nothing, Optional Left As Object = Nothing,
                             Optional Top As Object = Nothing, Optional HelpFile As Object = Nothing, Optional HelpContextID As Object = Nothing, Optional Type As Object = Nothing) As Object
        Dim reference = Type IsNot Nothing AndAlso CInt(Type) = 8
        Dim valid = Function(text As String) As Boolean
                        Try
                            Return Not reference OrElse ActiveWorkbook.Resolve(text, ActiveSheet) IsNot Nothing
                        Catch
                            Return False
                        End Try
                    End Function
        Dim answer = Ask(If(CStr(Title), "Input"), Prompt, {"Input"}, {CStr([Default])}, valid)
        If answer Is Nothing Then Return False
        If reference Then Return ActiveWorkbook.Resolve(answer(0), ActiveSheet)
        Return answer(0)
    End Function

    ''' <summary>There is no VBA here: Run reports the macro it was asked to run and runs nothing.</summary>
    Public Function Run(Macro As Object, ParamArray Args() As Object) As Object
        _LastRunMacro = CStr(Macro)
        Console.WriteLine("Run: " & _LastRunMacro)
        Return Nothing
    End Function
End Class

Public Class Application
    Inherits _Application
End Class
