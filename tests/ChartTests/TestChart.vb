''' <summary>
''' The chart control at 400 x 300 with series of plain values, whose mouse events the tests raise
''' as a user's clicks and drags.
''' </summary>
Friend Class TestChart
    Inherits Super2d3dGraph

    Public Sub New(ByVal style As STYLE2D3D, ParamArray series As Double()())
        Size = New Size(400, 300)
        Me.Style = style
        Dim sf As New SeriesFactory
        For Each s In series
            sf.NewSerie()
            For Each v In s
                sf.AddValue(v)
            Next
        Next
        sf.ApplyTo(Me)
    End Sub

    Public Sub Mouse(ByVal down As Point, ByVal up As Point)
        OnMouseDown(New MouseEventArgs(MouseButtons.Left, 1, down.X, down.Y, 0))
        If up <> down Then OnMouseMove(New MouseEventArgs(MouseButtons.Left, 0, up.X, up.Y, 0))
        OnMouseUp(New MouseEventArgs(MouseButtons.Left, 1, up.X, up.Y, 0))
    End Sub

    Public Sub Hover(ByVal p As Point)
        OnMouseMove(New MouseEventArgs(MouseButtons.None, 0, p.X, p.Y, 0))
    End Sub

    ''' <summary>The middle of a value's zone as last drawn.</summary>
    Public Function Spot(ByVal serie As Integer, ByVal item As Integer) As Point
        Dim r = m_vcc.GetByItemIndex(serie, item).RECT
        Return New Point(r.X + r.Width / 2, r.Y + r.Height / 2)
    End Function

    ''' <summary>Clicks a menu item by its captions, answering the text prompt it opens with answer.</summary>
    Public Sub Menu(ByVal answer As String, ParamArray path As String())
        Dim items = ContextMenu.MenuItems
        For Each p In path.Take(path.Length - 1)
            items = items.Cast(Of MenuItem).First(Function(m) m.Text = p).MenuItems
        Next
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim f = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(o) o.Modal)
                               If f Is Nothing Then Exit Sub
                               t.Stop()
                               f.Controls.OfType(Of TextBox).First.Text = answer
                               f.AcceptButton.PerformClick()
                           End Sub
        t.Start()
        items.Cast(Of MenuItem).First(Function(m) m.Text = path.Last).PerformClick()
        t.Dispose()
    End Sub

    Public Function Values(ByVal serie As Integer) As Double()
        Return Series(serie).Cast(Of Object).Select(Function(v) CDbl(v)).ToArray
    End Function
End Class
