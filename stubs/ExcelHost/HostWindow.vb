' Stand-in for Excel's main window: the add-in's ribbon tab drawn from its controls (groups, buttons, menus, the
' combo box), a formula bar, the active sheet as a grid to select cells and type values or formulas, and sheet tabs.
Public Class HostWindow
    Inherits Form

    ''' <summary>
    ''' Only columns A to Z are shown, with at least 100 rows or 20 rows past the sheet's last used
    ''' cell; Excel's grid reaches column XFD and row 1048576.
    ''' </summary>
    Private Const Columns As Integer = 26
    Private ReadOnly App As Excel.Application
    Private ReadOnly Grid As New DataGridView
    Private ReadOnly AddressBox As New Label
    Private ReadOnly FormulaBox As New TextBox
    Private ReadOnly SheetTabs As New ToolStrip
    Private EditingFormula As Boolean

    Public Sub New(ByVal app As Excel.Application, ByVal addin As ADXAddinModule)
        Me.App = app
        ' The title stays Book1 even when a file is opened, unlike Excel, which shows the active
        ' workbook's name.
        Text = "Book1 - ExcelHost"
        Size = New Size(1150, 720)
        Dim ribbon As New TabControl With {.Dock = DockStyle.Top, .Height = 90}
        For Each ribbonTab In addin.GetContainer().Components.OfType(Of ADXRibbonTab)()
            Dim page As New TabPage(ribbonTab.Caption)
            Dim groups As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False}
            For Each group In ribbonTab.Controls.OfType(Of ADXRibbonGroup)()
                Dim strip As New ToolStrip With {.Dock = DockStyle.None, .GripStyle = ToolStripGripStyle.Hidden, .Location = New Point(6, 20), .Font = Font}
                AddItems(strip.Items, group.Controls, False)
                Dim box As New GroupBox With {.Text = group.Caption, .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink}
                box.Controls.Add(strip)
                groups.Controls.Add(box)
            Next
            page.Controls.Add(groups)
            ribbon.TabPages.Add(page)
        Next
        Dim bar As New Panel With {.Dock = DockStyle.Top, .Height = 24}
        AddressBox.Dock = DockStyle.Left
        AddressBox.Width = 70
        AddressBox.TextAlign = ContentAlignment.MiddleCenter
        FormulaBox.Dock = DockStyle.Fill
        bar.Controls.Add(FormulaBox)
        bar.Controls.Add(AddressBox)
        With Grid
            .Dock = DockStyle.Fill
            .VirtualMode = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .RowHeadersWidth = 60
            .ColumnCount = Columns
        End With
        For c = 1 To Columns
            Grid.Columns(c - 1).HeaderText = ChrW(64 + c)
            Grid.Columns(c - 1).SortMode = DataGridViewColumnSortMode.NotSortable
        Next
        SheetTabs.Dock = DockStyle.Bottom
        SheetTabs.GripStyle = ToolStripGripStyle.Hidden
        Controls.AddRange({Grid, bar, ribbon, SheetTabs})
        AddHandler Grid.CellValueNeeded, AddressOf CellValueNeeded
        AddHandler Grid.CellValuePushed, AddressOf CellValuePushed
        AddHandler Grid.CellBeginEdit, Sub() EditingFormula = True
        AddHandler Grid.CellEndEdit, Sub() EditingFormula = False
        AddHandler Grid.SelectionChanged, AddressOf SelectionChanged
        AddHandler FormulaBox.KeyDown, AddressOf FormulaKeyDown
        AddHandler app.AfterCalculate, Sub() If app.ScreenUpdating Then Grid.Invalidate()
        ShowSheet()
    End Sub

    ''' <summary>Buttons click their control; a menu lists its buttons under its separators' captions; the combo box is editable.</summary>
    Private Sub AddItems(ByVal items As ToolStripItemCollection, ByVal controls As IEnumerable(Of ADXRibbonControl), ByVal inMenu As Boolean)
        ' Ribbon controls of other kinds, such as check boxes, edit boxes or galleries, are left
        ' out here, while Excel draws them.
        For Each control In controls.Where(Function(x) x.Visible)
            If TypeOf control Is ADXRibbonButton Then
                Dim button = CType(control, ADXRibbonButton)
                Dim item As ToolStripItem = If(inMenu, New ToolStripMenuItem(button.Caption), New ToolStripButton(button.Caption))
                AddHandler item.Click, Sub()
                                           button.PerformClick()
                                           ShowSheet()
                                       End Sub
                items.Add(item)
            ElseIf TypeOf control Is ADXRibbonMenu Then
                Dim menu As New ToolStripDropDownButton(control.Caption)
                AddItems(menu.DropDownItems, CType(control, ADXRibbonMenu).Controls, True)
                items.Add(menu)
            ElseIf TypeOf control Is ADXRibbonComboBox Then
                Dim combo = CType(control, ADXRibbonComboBox)
                Dim box As New ToolStripComboBox With {.DropDownStyle = ComboBoxStyle.DropDown, .Text = combo.Text}
                box.Items.AddRange(combo.Items.Select(Function(i) i.Caption).ToArray())
                AddHandler box.TextChanged, Sub() combo.Text = box.Text
                items.Add(New ToolStripLabel(combo.Caption))
                items.Add(box)
            ElseIf TypeOf control Is ADXRibbonMenuSeparator Then
                items.Add(New ToolStripSeparator)
                items.Add(New ToolStripLabel(control.Caption) With {.Font = New Font(Font, FontStyle.Bold)})
            ElseIf TypeOf control Is ADXRibbonSeparator Then
                items.Add(New ToolStripSeparator)
            End If
        Next
    End Sub

    ''' <summary>Shows the active sheet (a command may have added one), its tabs, and the active cell.</summary>
    Private Sub ShowSheet()
        Dim sheet As Excel.Worksheet = App.ActiveSheet
        Dim rows = Math.Max(100, CInt(sheet.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell).Row) + 20)
        If Grid.RowCount <> rows Then
            Grid.RowCount = rows
            For r = 0 To rows - 1
                Grid.Rows(r).HeaderCell.Value = CStr(r + 1)
            Next
        End If
        SheetTabs.Items.Clear()
        For Each s As Excel.Worksheet In App.Worksheets
            Dim tabSheet = s
            Dim item As New ToolStripButton(s.Name) With {.Checked = s Is sheet}
            AddHandler item.Click, Sub()
                                       tabSheet.Activate()
                                       ShowSheet()
                                   End Sub
            SheetTabs.Items.Add(item)
        Next
        Grid.Invalidate()
        Dim active = App.ActiveCell
        If active.Column <= Columns AndAlso active.Row <= rows Then Grid.CurrentCell = Grid(active.Column - 1, active.Row - 1)
        ShowActiveCell()
    End Sub

    Private Sub ShowActiveCell()
        AddressBox.Text = App.ActiveCell.Address(False, False)
        FormulaBox.Text = CStr(App.ActiveCell.Formula)
    End Sub

    Private Function Cell(ByVal row As Integer, ByVal column As Integer) As Excel.Range
        Return App.ActiveSheet.Cells(row + 1, column + 1)
    End Function

    ''' <summary>The shown value; the formula in the cell being edited.</summary>
    Private Sub CellValueNeeded(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs)
        Dim current = Grid.CurrentCell
        Dim editing = EditingFormula AndAlso current IsNot Nothing AndAlso current.RowIndex = e.RowIndex AndAlso current.ColumnIndex = e.ColumnIndex
        e.Value = If(editing, CStr(Cell(e.RowIndex, e.ColumnIndex).Formula), Cell(e.RowIndex, e.ColumnIndex).Text)
    End Sub

    Private Sub CellValuePushed(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs)
        EditingFormula = False
        Cell(e.RowIndex, e.ColumnIndex).Formula = If(CStr(e.Value), "")
        ShowSheet()
    End Sub

    ''' <summary>The grid's selection becomes Excel's: a block, or the cells one by one; the current cell is the active cell.</summary>
    Private Sub SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        EditingFormula = False
        Dim cells = Grid.SelectedCells.Cast(Of DataGridViewCell)().ToList()
        If cells.Count = 0 Then Return
        Dim top = cells.Min(Function(c) c.RowIndex), left = cells.Min(Function(c) c.ColumnIndex)
        Dim bottom = cells.Max(Function(c) c.RowIndex), right = cells.Max(Function(c) c.ColumnIndex)
        Dim address As String
        If cells.Count = (bottom - top + 1) * (right - left + 1) Then
            address = Cell(top, left).Address(False, False) & ":" & Cell(bottom, right).Address(False, False)
        Else
            address = String.Join(",", cells.Select(Function(c) Cell(c.RowIndex, c.ColumnIndex).Address(False, False)))
        End If
        App.ActiveSheet.Range(address).Select()
        ShowActiveCell()
    End Sub

    Private Sub FormulaKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then
            ' Enter leaves the active cell where it is in this stub, while Excel by default moves
            ' it down one row.
            App.ActiveCell.Formula = FormulaBox.Text
            ShowSheet()
            e.SuppressKeyPress = True
        ElseIf e.KeyCode = Keys.Escape Then
            ShowActiveCell()
        End If
    End Sub
End Class
