''' <summary>
''' The chart library's example: a chart and the grid it reads. Start: ChartExample.exe data [style],
''' where data is a text file (tab-separated: first line the column headers, each later line its row
''' header and values) or numbers given on the command line (rows split by ";", values by ","), and
''' style a STYLE2D3D member name. XYZ styles read the headers as x and z. Everything else is on the
''' chart's right-click menu (in Spanish under a Spanish locale, e.g. LANG=es_ES.UTF-8) and the
''' mouse: click, drag a rectangle or Ctrl-drag values; XYZ charts rotate when dragged.
''' </summary>
Public Class ChartForm
    Inherits Form

    Private ReadOnly grid As New DataGridView With {.Dock = DockStyle.Bottom, .Height = 170, .AllowUserToAddRows = False}
    Private ReadOnly chart As New Super2d3dGraph With {.Dock = DockStyle.Fill}

    Public Sub New(ByVal rows As String()(), ByVal style As STYLE2D3D, ByVal title As String)
        Text = "Super2d3dGraph example - " & title
        Size = New Size(900, 720)
        For Each h In rows(0).Skip(1)
            grid.Columns(grid.Columns.Add(h, h)).ValueType = GetType(Double)
        Next
        For Each r In rows.Skip(1)
            grid.Rows(grid.Rows.Add(r.Skip(1).Select(Function(v) CObj(Val(v))).ToArray)).HeaderCell.Value = r(0)
        Next
        Controls.Add(chart)
        Controls.Add(grid)
        Dim xyz = style >= STYLE2D3D.STYLE3D_BAR
        chart.Title = title
        chart.ShowXAxis = True
        chart.ShowYAxis = True
        chart.ShowZAxis = True
        chart.Style = style
        ' The library leaves the date format of the x axis to its caller; its default "N" is a number format.
        If style = STYLE2D3D.STYLE2D_XY_DATETIME OrElse style = STYLE2D3D.STYLE2D_XY_LINE_DATETIME OrElse style = STYLE2D3D.STYLE2D_GANTT Then chart.XAxisNumericFormat = "d"
        If PointSize() = 1 Then
            chart.SetDataSource(grid, If(xyz, DATASOURCE_SCHEME.XZ_HEADERS_Y_CELLS, DATASOURCE_SCHEME.CELL_VALUES))
        Else
            LoadPoints()
            AddHandler grid.CellValueChanged, Sub() LoadPoints()
        End If
        Dim rowHeads = rows.Skip(1).Select(Function(r) r(0)).ToArray
        ' One name a series: the headers of the columns its points take.
        Dim heads = rows(0).Skip(1).ToArray, n = Math.Max(PointSize(), 1)
        chart.SeriesLegend = If(xyz, rowHeads, Enumerable.Range(0, heads.Length \ n).Select(Function(i) String.Join("/", heads.Skip(i * n).Take(n))).ToArray)
        chart.ItemsLegend = If(xyz, rows(0).Skip(1).ToArray, rowHeads)
        chart.HotSpotsEnabled = True
        chart.EnableRectangularSelectionOnDrag = True
        chart.EnableDragItemsWithControlKey = True
        chart.XAxisRotationEnabled = xyz
        chart.YAxisRotationEnabled = xyz
        AddHandler chart.MouseDown, Sub() chart.Focus()
        If Globalization.CultureInfo.CurrentUICulture.TwoLetterISOLanguageName = "es" Then chart.BuiltinDialogLanguage = LANGUAGE.LANG_SPANISH
        chart.BuiltinDialogAllowed = True
    End Sub

    ''' <summary>
    ''' With the chart focused, Up and Down move the selected values, Left and Right the selection.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        If Not chart.ContainsFocus Then Return MyBase.ProcessCmdKey(msg, keyData)
        Select Case keyData
            Case Keys.Up, Keys.Down : chart.SelectionOpAdd(0, If(keyData = Keys.Up, 1, -1))
            Case Keys.Left : chart.SelectionMoveLeft(1, True)
            Case Keys.Right : chart.SelectionMoveRight(1, True)
            Case Else : Return MyBase.ProcessCmdKey(msg, keyData)
        End Select
        Return True
    End Function

    ''' <summary>Values a point of the style takes from the grid; 0 for a triangle mesh.</summary>
    Private Function PointSize() As Integer
        Select Case chart.Style
            Case STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_LINE, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_SCATTER, STYLE2D3D.STYLE2D_HIGHLOW, STYLE2D3D.STYLE2D_XY_DATETIME, STYLE2D3D.STYLE2D_XY_LINE_DATETIME
                Return 2
            Case STYLE2D3D.STYLE2D_XY_SPLINE_DEV, STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_GANTT
                Return 3
            Case STYLE2D3D.STYLE2D_CANDLESTICK
                Return 4
            Case STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE
                Return 0
        End Select
        Return 1
    End Function

    ''' <summary>
    ''' The grid schemes give plain values or XYZ points; styles whose points hold more values take
    ''' them from consecutive columns of each row (days from today for dates), and the triangle
    ''' surface meshes the XYZ points.
    ''' </summary>
    Private Sub LoadPoints()
        Dim sf As New SeriesFactory, n = PointSize(), d = Date.Today
        If n = 0 Then
            sf.AddDataFromSource(grid, DATASOURCE_SCHEME.XZ_HEADERS_Y_CELLS)
            sf.Series = {New ArrayList(sf.Series.SelectMany(Function(s) s.Cast(Of Object)).ToArray)}
            sf.GenerateMesh()
        End If
        For c = 0 To If(n = 0, -1, grid.Columns.Count - n) Step Math.Max(n, 1)
            sf.NewSerie()
            For Each r As DataGridViewRow In grid.Rows
                Dim v = Enumerable.Range(c, n).Select(Function(i) CDbl(r.Cells(i).Value)).ToArray
                Select Case chart.Style
                    Case STYLE2D3D.STYLE2D_HIGHLOW : sf.AddHighLow(v(0), v(1))
                    Case STYLE2D3D.STYLE2D_XY_DATETIME, STYLE2D3D.STYLE2D_XY_LINE_DATETIME : sf.AddDateTimeValue(d.AddDays(v(0)), v(1))
                    Case STYLE2D3D.STYLE2D_BUBBLE : sf.AddBubble(v(0), v(1), v(2))
                    Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE : sf.AddHighLowClose(v(0), v(1), v(2))
                    Case STYLE2D3D.STYLE2D_GANTT : sf.AddTask(d.AddDays(v(0)), d.AddDays(v(0) + v(1)), v(2))
                    Case STYLE2D3D.STYLE2D_CANDLESTICK : sf.AddHighLowOpenClose(v(0), v(1), v(2), v(3))
                    Case Else : If n = 2 Then sf.AddPoint(v(0), v(1)) Else sf.AddPoint(v(0), v(1), v(2))
                End Select
            Next
        Next
        sf.ApplyTo(chart)
    End Sub

    <STAThread>
    Public Shared Sub Main(ByVal args As String())
        If args.Length = 0 Then
            MessageBox.Show("ChartExample.exe data-file-or-numbers [STYLE2D3D name]" & vbCrLf & "numbers: 12,8,15;9,11,7", "Super2d3dGraph example")
            Exit Sub
        End If
        Dim rows As String()()
        If IO.File.Exists(args(0)) Then
            rows = IO.File.ReadAllLines(args(0)).Where(Function(l) l.Trim <> "").Select(Function(l) l.Split(ControlChars.Tab)).ToArray
        Else
            Dim data = args(0).Split(";"c).Select(Function(l, i) {CStr(i + 1)}.Concat(l.Split(","c)).ToArray).ToArray
            rows = {Enumerable.Range(0, data(0).Length).Select(Function(i) If(i = 0, "", CStr(i))).ToArray}.Concat(data).ToArray
        End If
        Dim style = If(args.Length > 1, CType([Enum].Parse(GetType(STYLE2D3D), args(1), True), STYLE2D3D), STYLE2D3D.STYLE2D_BAR)
        Application.EnableVisualStyles()
        Application.Run(New ChartForm(rows, style, IO.Path.GetFileName(args(0))))
    End Sub
End Class
