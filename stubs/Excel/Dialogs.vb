' Stand-in for Excel's Dialogs, Dialog (the function wizard) and WorksheetFunction (Microsoft.Office.Interop.Excel),
' with the small WinForms dialog that the wizard and InputBox show.
Public Class Dialogs
    Private ReadOnly App As _Application

    Friend Sub New(app As _Application)
        Me.App = app
    End Sub

    Default Public ReadOnly Property Item(Index As XlBuiltInDialog) As Dialog
        Get
            Return New Dialog(App, Index)
        End Get
    End Property
End Class

Public Class Dialog
    Private ReadOnly App As _Application
    Private ReadOnly Index As XlBuiltInDialog

    Friend Sub New(app As _Application, index As XlBuiltInDialog)
        Me.App = app
        Me.Index = index
    End Sub

    ''' <summary>The function wizard: asks for the arguments of the registered function begun in the active cell ("=NORMALRAND(")
    ''' and completes its formula, the arguments joined by the list separator. False when cancelled or no function is begun.</summary>
    Public Function Show() As Boolean
        If Index <> XlBuiltInDialog.xlDialogFunctionWizard Then Throw New NotSupportedException(Index.ToString())
        Dim cell = App.ActiveCell
        Dim m = Regex.Match(CStr(cell.Formula), "^=\s*([A-Za-z_][\w.]*)\s*\(")
        Dim f As Tuple(Of String(), Func(Of Object(), Object)) = Nothing
        If Not m.Success OrElse Not App.Functions.TryGetValue(m.Groups(1).Value, f) Then Return False
        Dim args = Ask("Function Arguments", m.Groups(1).Value, f.Item1, New String(f.Item1.Length - 1) {})
        If args Is Nothing Then Return False
        Dim used = args.Length
        Do While used > 0 AndAlso args(used - 1).Trim() = ""
            used -= 1
        Loop
        Dim separator = CStr(App.International(XlApplicationInternational.xlListSeparator))
        cell.Formula = "=" & m.Groups(1).Value & "(" & String.Join(separator, args.Take(used).Select(AddressOf Quoted)) & ")"
        Return True
    End Function

    ''' <summary>As Excel's wizard does, a bare word that is no reference or TRUE/FALSE is taken as text: MyMacro becomes "MyMacro".</summary>
    Private Shared Function Quoted(arg As String) As String
        Dim t = arg.Trim()
        If Not Regex.IsMatch(t, "^[A-Za-z_][\w. ]*$") OrElse Regex.IsMatch(t, "^(\$?[A-Z]{1,3}\$?\d+(:\$?[A-Z]{1,3}\$?\d+)?|TRUE|FALSE)$", RegexOptions.IgnoreCase) Then Return arg
        Return """" & t & """"
    End Function
End Class

Public Class WorksheetFunction
    ''' <summary>The numbers among the arguments and the cells of the ranges given.</summary>
    Public Function Count(ParamArray Args() As Object) As Double
        Dim n = 0
        For Each a In Args
            Dim r = TryCast(a, Range)
            If r IsNot Nothing Then
                n += r.Sheet.Store.Where(Function(p) TypeOf p.Value.Value Is Double AndAlso r.Contains(p.Key)).Count()
            ElseIf a IsNot Nothing AndAlso IsNumeric(a) Then
                n += 1
            End If
        Next
        Return n
    End Function
End Class

Friend Module Prompts
    ''' <summary>A modal dialog: the heading, then one labelled TextBox per name (its Name is that name, its text from texts),
    ''' and OK/Cancel. OK is refused while valid rejects a box. The boxes' texts, or Nothing on Cancel.</summary>
    Friend Function Ask(title As String, heading As String, names As String(), texts As String(), Optional valid As Func(Of String, Boolean) = Nothing) As String()
        Using form As New WinForms.Form With {.Text = title, .FormBorderStyle = WinForms.FormBorderStyle.FixedDialog, .StartPosition = WinForms.FormStartPosition.CenterScreen,
                                              .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
            Dim note As New WinForms.Label With {.Text = heading, .Location = New Point(12, 12), .Size = New Size(340, 30)}
            form.Controls.Add(note)
            Dim boxes As New List(Of WinForms.TextBox)
            For i = 0 To names.Length - 1
                form.Controls.Add(New WinForms.Label With {.Text = names(i), .Location = New Point(12, 50 + 30 * i), .Size = New Size(130, 20)})
                boxes.Add(New WinForms.TextBox With {.Name = names(i), .Text = texts(i), .Location = New Point(150, 47 + 30 * i), .Width = 200})
            Next
            Dim y = 55 + 30 * names.Length
            Dim ok As New WinForms.Button With {.Text = "OK", .Name = "OK", .DialogResult = WinForms.DialogResult.OK, .Location = New Point(194, y)}
            Dim cancel As New WinForms.Button With {.Text = "Cancel", .Name = "Cancel", .DialogResult = WinForms.DialogResult.Cancel, .Location = New Point(275, y)}
            form.Controls.AddRange(boxes.ToArray())
            form.Controls.AddRange({ok, cancel})
            form.AcceptButton = ok
            form.CancelButton = cancel
            form.ClientSize = New Size(362, y + 35)
            AddHandler form.FormClosing, Sub(sender, e)
                                             If form.DialogResult = WinForms.DialogResult.OK AndAlso valid IsNot Nothing AndAlso Not boxes.All(Function(b) valid(b.Text)) Then
                                                 e.Cancel = True
                                                 note.Text = "The reference is not valid."
                                             End If
                                         End Sub
            If form.ShowDialog() <> WinForms.DialogResult.OK Then Return Nothing
            Return boxes.Select(Function(b) b.Text).ToArray()
        End Using
    End Function
End Module
