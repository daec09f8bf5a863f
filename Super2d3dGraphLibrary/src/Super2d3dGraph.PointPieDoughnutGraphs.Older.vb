' Draws point, pie and doughnut charts onto the control's drawing surface `_g` inside a given plot
' rectangle `r`, reading state shared across the class: the value lists in `m_arrSeries`, the
' colours in `m_arrSeriesColor`, and the minimum, range, middle and sum figures. The point chart
' walks every series and places one marker per value, column by column. The pie and doughnut walk
' only the first series, one slice per value, and each uses the highlight and legend arrays. When
' values or hotspots are on, the charts add a caption for each item to `m_vcc` instead of drawing
' text here. `Option Strict Off` lets the `Object` values returned by the enumerators be used
' directly in arithmetic.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class Super2D3dGraph
  Inherits System.Windows.Forms.UserControl

  'Chart Specific

  Private Sub m_DrawPoint(ByVal posx As Single, ByVal posy As Single, ByVal col As Color)
    ' The bounding square is centred on (`posx`, `posy`) and has a half-side of `m_PointSize`.
    ' With size 4 at (50,50) it is an 8x8 box starting at (46,46); the rectangle and circle styles
    ' use it.
    Dim rec As Rectangle = New Rectangle( _
       CInt(posx - m_PointSize), CInt(posy - m_PointSize), CInt(m_PointSize * 2), CInt(m_PointSize * 2))

    ' A style value that matches none of the cases draws nothing.
    Select Case m_PointStyle
      Case STYLEPOINT.STYLEPOINT_RECTANGLE
        ' Each marker is filled with the given colour and then outlined in black; `Using` disposes
        ' the brush and pen after every point.
        Using br As New SolidBrush(col), pn As New Pen(Color.Black)
          _g.FillRectangle(br, rec)
          _g.DrawRectangle(pn, rec)
        End Using

      Case STYLEPOINT.STYLEPOINT_CIRCLE
        Using br As New SolidBrush(col), pn As New Pen(Color.Black)
          _g.FillEllipse(br, rec)
          _g.DrawEllipse(pn, rec)
        End Using

      Case STYLEPOINT.STYLEPOINT_TRIANGLE
        ' The triangle uses half of `m_PointSize`, so its width is `m_PointSize`, half that of the
        ' rectangle and circle. With size 4 at (50,50) its corners are (50,48), (52,52) and
        ' (48,52).
        Dim pts() As PointF = New PointF() _
            {New PointF(posx, CSng(posy - (m_PointSize / 2))), _
            New PointF(CSng(posx + (m_PointSize / 2)), CSng(posy + (m_PointSize / 2))), _
            New PointF(CSng(posx - (m_PointSize / 2)), CSng(posy + (m_PointSize / 2)))}
        Using br As New SolidBrush(col), pn As New Pen(Color.Black)
          _g.FillPolygon(br, pts)
          _g.DrawPolygon(pn, pts)
        End Using

    End Select
  End Sub

  ''' <summary>
  ''' Plots each series as markers spread evenly across `r`, one column per x position, with heights
  ''' scaled from the series range.
  ''' </summary>
  Private Sub m_DrawPointGraph(ByVal r As Rectangle)

    Dim tmpfillcolor As Color
    Dim tmpbordercolor As Color
    Dim sf As New StringFormat
    Dim tmpLeft As Single
    Dim tmpdif As Single
    Dim tmpTop As Long
    Dim i As Integer
    Dim tmpLen As Integer

    Dim enumerator As IEnumerator

    ' With no x positions there is nothing to plot, and the exit also avoids dividing by zero
    ' below.
    If m_lngNumX = 0 Then
      Exit Sub
    End If

    tmpLen = UBound(m_arrSeries)

    ' `tmpdif` is the column width. With `r.Width` 400 and 4 positions it is 100, and points fall
    ' at `Left`+50, 150, 250 and 350. With a single position the step is 0 and the point sits at
    ' `r.Left`.
    If m_lngNumX > 1 Then
      tmpdif = CSng(r.Width / m_lngNumX)
    Else
      tmpdif = 0
    End If

    ' `tmpTop` is the pixel row of `m_dblSeriesMiddleY`: the bottom edge minus the middle's share
    ' of the range times the height. With bottom 300, height 200, middle 25 and range 100 it is
    ' 250.
    tmpTop = CLng(r.Bottom - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height))

    For i = 0 To tmpLen
      tmpLeft = CSng(r.Left + tmpdif / 2)

      tmpfillcolor = ControlPaint.Dark(m_arrSeriesColor(i), 0.2)
      tmpbordercolor = ControlPaint.Light(m_arrSeriesColor(i), 0.2)

      enumerator = m_arrSeries(i).GetEnumerator

      Do While enumerator.MoveNext
        Try
          ' `Offset` is the value's height above the minimum, less the middle's height. With min
          ' 0, range 100, height 200, middle 25 and value 75 it is 150 - 50 = 100, so the point
          ' lands at 250 - 100 = 150, i.e. 150 pixels above the bottom.
          Dim Offset As Long = CLng(((enumerator.Current - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))

          m_DrawPoint(tmpLeft, (tmpTop - Offset), m_arrSeriesColor(i))

          If m_blnShowValues Or m_blnHotSpots Then
            ' The caption text sits 15 pixels above the marker, and the marker centre is passed as
            ' its anchor point.
            m_vcc.AddCaption(New ValueCaption(tmpLeft, CInt(tmpTop - Offset - 15), CStr(enumerator.Current), tmpLeft, CInt(tmpTop - Offset)))
          End If
          ' The column advances only after a successful draw; an item that throws is ignored and
          ' the next value takes the same x.
          tmpLeft = tmpLeft + tmpdif
        Catch ex As Exception

        End Try
      Loop
    Next
  End Sub

  ''' <summary>
  ''' Draws the first series as a pie; each slice's angle is its absolute value's share of
  ''' `m_dblSeriesRangeSumY(0)`, and slices run on from angle 0.
  ''' </summary>
  Private Sub m_DrawPieGraph(ByVal r As Rectangle)
    Dim tmpcolor1 As Color
    Dim tmpcolor2 As Color
    Dim tmpcolor3 As Color
    Dim tmpcolor4 As Color

    Dim enumerator As IEnumerator
    Dim i As Long
    Dim tmpstartangle As Single
    Dim tmpsweepangle As Single
    Dim sf As New StringFormat

    Dim r2 As Rectangle
    Dim r3 As Rectangle

    If m_lngNumX = 0 Then
      Exit Sub
    End If

    sf.Alignment = StringAlignment.Center
    sf.LineAlignment = StringAlignment.Center

    ' Takes the largest square centred in `r` so the pie stays circular; `r` of 400x300 at (0,0)
    ' gives (50,0,300,300).
    If r.Width > r.Height Then
      r2 = New Rectangle(CType(r.Left + r.Width / 2 - r.Height / 2, Integer), r.Top, r.Height, r.Height)
    Else
      r2 = New Rectangle(r.Left, CInt(r.Top + r.Height / 2 - r.Width / 2), r.Width, r.Width)
    End If

    Dim tmpOffset As Long

    ' Looks for any non-empty highlight entry; if none exists, `i` ends past `UBound`. When one
    ' exists, the square shrinks by 10% (5% per side) so exploded slices stay inside: 300 becomes
    ' (65,15,270,270).
    For i = 0 To UBound(m_arrItemsHighlight)
      If m_arrItemsHighlight(i) <> "" Then
        Exit For
      End If
    Next
    If i <= UBound(m_arrItemsHighlight) Then
      tmpOffset = CLng(r2.Width * 0.1)
      r2 = New Rectangle(CType(r2.Left + (tmpOffset / 2), Integer), CType(r2.Top + (tmpOffset / 2), Integer), CType(r2.Width - tmpOffset, Integer), CType(r2.Height - tmpOffset, Integer))
    End If

    ' The shadow rectangle is the pie square shifted 5 pixels right and 5 up.
    r3 = New Rectangle(r2.Left + 5, r2.Top - 5, r2.Width, r2.Height)

    Dim tmpLabelWidth As Single
    ' The width of the largest value with a "(100%)" suffix serves as the gap that pushes
    ' side-placed captions clear of the pie.
    Dim tmpMaxLabel As String = m_dblSeriesMaxY.ToString(m_strValuesFormat) & " (100%)"
    Dim labelSize As SizeF = _g.MeasureString(tmpMaxLabel, m_ValuesFont)
    tmpLabelWidth = labelSize.Width
    ' The shadow pass draws the same slices at alpha 100 in the shifted rectangle before the main
    ' pass, so the main pie covers most of it.
    If m_blnShadow Then
      Dim tmpStartAngle2 As Single
      Dim tmpSweepAngle2 As Single
      Dim tmpdbl4 As Single
      Dim rtmp As Rectangle

      i = 0
      enumerator = m_arrSeries(0).GetEnumerator
      Do While enumerator.MoveNext
        Try
          ' Items past the end of the colour array keep the colours from the previous item.
          If i <= UBound(m_arrSeriesColor) Then
            If m_blnSolidColor Then
              tmpcolor1 = m_arrSeriesColor(i)
              tmpcolor2 = tmpcolor1
            Else
              tmpcolor1 = ControlPaint.Dark(m_arrSeriesColor(i), 0.2)
              tmpcolor2 = ControlPaint.Light(m_arrSeriesColor(i), 0.2)
            End If
            tmpcolor3 = Color.FromArgb(100, tmpcolor1.R, tmpcolor1.G, tmpcolor1.B)
            tmpcolor4 = Color.FromArgb(100, tmpcolor2.R, tmpcolor2.G, tmpcolor2.B)
          End If

          ' With value 25 and sum 100 the sweep is 90 degrees; negative values count by their
          ' magnitude.
          tmpSweepAngle2 = CSng((Math.Abs(enumerator.Current) * 360.0F) / m_dblSeriesRangeSumY(0))

          rtmp = r3
          ' A highlighted slice moves outward along its mid-angle by 10% of the rectangle. Start 0
          ' and sweep 90 give 45 degrees, so a 270 square shifts by (19,19). `rtmp` restores the
          ' rectangle so only that slice moves.
          If UBound(m_arrItemsHighlight) >= i Then
            If m_arrItemsHighlight(i) <> "" Then
              tmpdbl4 = (tmpStartAngle2 + (tmpSweepAngle2 / 2)) * Math.PI / 180
              r3.Offset(CInt(Math.Cos(tmpdbl4) * r3.Width * 0.1), CInt(Math.Sin(tmpdbl4) * r3.Height * 0.1))
            End If
          End If
          _g.FillPie(New LinearGradientBrush(r3, tmpcolor3, tmpcolor4, LinearGradientMode.Vertical), r3, tmpStartAngle2, tmpSweepAngle2)
          r3 = rtmp
          tmpStartAngle2 = tmpStartAngle2 + tmpSweepAngle2
          i = i + 1
        Catch ex As Exception

        End Try
      Loop
    End If

    i = 0

    ' The main pass restarts the enumerator, `i` and the angle so that colour, highlight and
    ' legend indexes match the shadow pass.
    enumerator = m_arrSeries(0).GetEnumerator
    tmpstartangle = 0
    Do While enumerator.MoveNext
      Try
        If i <= UBound(m_arrSeriesColor) Then
          If m_blnSolidColor Then
            tmpcolor1 = m_arrSeriesColor(i)
            tmpcolor2 = tmpcolor1
          Else
            tmpcolor1 = ControlPaint.Dark(m_arrSeriesColor(i), 0.2)
            tmpcolor2 = ControlPaint.Light(m_arrSeriesColor(i), 0.2)
          End If
          tmpcolor3 = Color.FromArgb(100, tmpcolor1.R, tmpcolor1.G, tmpcolor1.B)
          tmpcolor4 = Color.FromArgb(100, tmpcolor2.R, tmpcolor2.G, tmpcolor2.B)
        End If

        ' `r3` keeps the unshifted square so it can be restored after a highlighted slice is
        ' drawn.
        r3 = r2
        tmpsweepangle = CSng((Math.Abs(enumerator.Current) * 360.0F) / m_dblSeriesRangeSumY(0))

        If UBound(m_arrItemsHighlight) >= i Then
          If m_arrItemsHighlight(i) <> "" Then
            Dim tmpdbl1 As Single = (tmpstartangle + (tmpsweepangle / 2)) * Math.PI / 180
            r2.Offset(CInt(Math.Cos(tmpdbl1) * r2.Width * 0.1), CInt(Math.Sin(tmpdbl1) * r2.Height * 0.1))
          End If
        End If
        Using br As New LinearGradientBrush(r2, tmpcolor1, tmpcolor2, LinearGradientMode.Vertical)
          _g.FillPie(br, r2, tmpstartangle, tmpsweepangle)
        End Using

        ' Bevel joins keep the 2-pixel outline from extending far past the sharp centre corner of
        ' narrow slices.
        Using p As Pen = New Pen(Color.Black, 2)
          p.LineJoin = LineJoin.Bevel
          _g.DrawPie(p, r2, tmpstartangle, tmpsweepangle)
        End Using

        r2 = r3

        ' The caption is the legend entry, or "Item n" when the legend is shorter, followed by the
        ' slice's share as a percentage.
        If m_blnShowValues Or m_blnHotSpots Then
          Dim tmplabel As String
          If UBound(m_arrItemsLegend) >= i Then
            tmplabel = m_arrItemsLegend(i)
          Else
            tmplabel = "Item " & CStr(i + 1)
          End If
          Dim tmpSingle1 As Single = CSng(Math.Abs(enumerator.Current) / m_dblSeriesRangeSumY(0))
          tmplabel = tmplabel & " (" & tmpSingle1.ToString("p") & ")"
          ' These give the offset from the centre to a point 10 pixels beyond the rim at the
          ' slice's mid-angle. `r2` has been restored, so captions follow the unexploded slice.
          Dim tmpfloat As Single = CSng(Math.Cos(((tmpstartangle + (tmpsweepangle / 2)) * Math.PI) / 180) * ((r2.Width / 2) + 10))
          Dim tmpsingle2 As Single = CSng(Math.Sin(((tmpstartangle + (tmpsweepangle / 2)) * Math.PI) / 180) * ((r2.Height / 2) + 10))
          ' Slices over 50 degrees, or every slice when smart placement is off, get a caption
          ' inside at 70% of that offset. Narrower smart-placed slices get a caption beside the
          ' square, with an anchor at 75% on the slice.
          If tmpsweepangle > 50 Or Not (m_ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT) Then
            m_vcc.AddCaption(New ValueCaption(CInt(tmpfloat * 0.7 + r2.Left + r2.Width / 2), CInt(tmpsingle2 * 0.7 + r2.Top + r2.Height / 2), tmplabel, tmpsweepangle))
          Else
            ' The sign of the cosine picks the side: a mid-angle of 45 degrees gives a positive
            ' value, so the caption goes right of the pie.
            If tmpfloat > 0 Then
              m_vcc.AddCaption(New ValueCaption(CInt(r2.Right + tmpLabelWidth), CInt(tmpsingle2 + r2.Top + r2.Height / 2), tmplabel, CInt(tmpfloat * 0.75 + r2.Left + r2.Width / 2), CInt(tmpsingle2 * 0.75 + r2.Top + r2.Height / 2), tmpsweepangle))
            Else
              m_vcc.AddCaption(New ValueCaption(CInt(r2.Left - tmpLabelWidth), CInt(tmpsingle2 + r2.Top + r2.Height / 2), tmplabel, CInt(tmpfloat * 0.75 + r2.Left + r2.Width / 2), CInt(tmpsingle2 * 0.75 + r2.Top + r2.Height / 2), tmpsweepangle))
            End If
          End If
        End If
        tmpstartangle = tmpstartangle + tmpsweepangle
        i = i + 1
      Catch ex As Exception

      End Try
    Loop
  End Sub

  ''' <summary>
  ''' Draws the first series as a doughnut with the same sizing, shadow, highlight and caption steps
  ''' as the pie. Each slice is a ring segment around a hole of radius `m_intHoleSize` pixels at the
  ''' centre of the slice's own rectangle.
  ''' </summary>
  Private Sub m_DrawDoughnutGraph(ByVal r As Rectangle)
    Dim tmpcolor1 As Color
    Dim tmpcolor2 As Color
    Dim tmpcolor3 As Color
    Dim tmpcolor4 As Color

    Dim enumerator As IEnumerator
    Dim i As Long
    Dim tmpstartangle As Single
    Dim tmpsweepangle As Single
    Dim sf As New StringFormat

    Dim r2 As Rectangle
    Dim r3 As Rectangle

    If m_lngNumX = 0 Then
      Exit Sub
    End If

    sf.Alignment = StringAlignment.Center
    sf.LineAlignment = StringAlignment.Center

    If r.Width > r.Height Then
      r2 = New Rectangle(CType(r.Left + r.Width / 2 - r.Height / 2, Integer), r.Top, r.Height, r.Height)
    Else
      r2 = New Rectangle(r.Left, CInt(r.Top + r.Height / 2 - r.Width / 2), r.Width, r.Width)
    End If

    Dim tmpOffset As Long

    For i = 0 To UBound(m_arrItemsHighlight)
      If m_arrItemsHighlight(i) <> "" Then
        Exit For
      End If
    Next
    If i <= UBound(m_arrItemsHighlight) Then
      tmpOffset = CLng(r2.Width * 0.1)
      r2 = New Rectangle(CType(r2.Left + (tmpOffset / 2), Integer), CType(r2.Top + (tmpOffset / 2), Integer), CType(r2.Width - tmpOffset, Integer), CType(r2.Height - tmpOffset, Integer))
    End If

    r3 = New Rectangle(r2.Left + 5, r2.Top - 5, r2.Width, r2.Height)

    Dim tmpLabelWidth As Single
    Dim tmpMaxLabel As String = m_dblSeriesMaxY.ToString(m_strValuesFormat) & " (100%)"
    Dim labelSize As SizeF = _g.MeasureString(tmpMaxLabel, m_ValuesFont)
    tmpLabelWidth = labelSize.Width
    ' The shadow pass again uses alpha-100 colours in the shifted rectangle, drawn first.
    If m_blnShadow Then
      Dim tmpStartAngle2 As Single
      Dim tmpSweepAngle2 As Single
      Dim tmpdbl4 As Single
      Dim rtmp As Rectangle
      Dim tmpPath2 As GraphicsPath
      Dim r5 As Rectangle

      i = 0
      enumerator = m_arrSeries(0).GetEnumerator
      Do While enumerator.MoveNext
        Try
          If i <= UBound(m_arrSeriesColor) Then
            If m_blnSolidColor Then
              tmpcolor1 = m_arrSeriesColor(i)
              tmpcolor2 = tmpcolor1
            Else
              tmpcolor1 = ControlPaint.Dark(m_arrSeriesColor(i), 0.2)
              tmpcolor2 = ControlPaint.Light(m_arrSeriesColor(i), 0.2)
            End If
            tmpcolor3 = Color.FromArgb(100, tmpcolor1.R, tmpcolor1.G, tmpcolor1.B)
            tmpcolor4 = Color.FromArgb(100, tmpcolor2.R, tmpcolor2.G, tmpcolor2.B)
          End If

          tmpSweepAngle2 = CSng((Math.Abs(enumerator.Current) * 360.0F) / m_dblSeriesRangeSumY(0))

          rtmp = r3
          If UBound(m_arrItemsHighlight) >= i Then
            If m_arrItemsHighlight(i) <> "" Then
              tmpdbl4 = (tmpStartAngle2 + (tmpSweepAngle2 / 2)) * Math.PI / 180
              r3.Offset(CInt(Math.Cos(tmpdbl4) * r3.Width * 0.1), CInt(Math.Sin(tmpdbl4) * r3.Height * 0.1))
            End If
          End If

          ' The outer arc runs forward, then the inner arc runs back from the end angle to the
          ' start, and `CloseFigure` joins them into one ring segment. A hole size of 20 gives a
          ' 40x40 inner square.
          tmpPath2 = New GraphicsPath()
          tmpPath2.AddArc(r3, tmpStartAngle2, tmpSweepAngle2)
          r5 = New Rectangle(CInt(r3.Left + r3.Width / 2 - m_intHoleSize), CInt(r3.Top + r3.Height / 2 - m_intHoleSize), m_intHoleSize * 2, m_intHoleSize * 2)
          tmpPath2.AddArc(r5, tmpStartAngle2 + tmpSweepAngle2, -tmpSweepAngle2)
          tmpPath2.CloseFigure()
          _g.g.FillPath(New LinearGradientBrush(r3, tmpcolor3, tmpcolor4, LinearGradientMode.Vertical), tmpPath2)

          r3 = rtmp
          tmpStartAngle2 = tmpStartAngle2 + tmpSweepAngle2
          i = i + 1
        Catch ex As Exception
          ' In this pass a failure is shown in a message box; the other loops ignore theirs.
          MessageBox.Show(ex.ToString())
        End Try
      Loop
    End If

    i = 0

    ' The main pass restarts the enumerator, `i` and the angle so indexes match the shadow pass.
    enumerator = m_arrSeries(0).GetEnumerator
    tmpstartangle = 0
    Do While enumerator.MoveNext
      Try
        If i <= UBound(m_arrSeriesColor) Then
          If m_blnSolidColor Then
            tmpcolor1 = m_arrSeriesColor(i)
            tmpcolor2 = tmpcolor1
          Else
            tmpcolor1 = ControlPaint.Dark(m_arrSeriesColor(i), 0.2)
            tmpcolor2 = ControlPaint.Light(m_arrSeriesColor(i), 0.2)
          End If
          tmpcolor3 = Color.FromArgb(100, tmpcolor1.R, tmpcolor1.G, tmpcolor1.B)
          tmpcolor4 = Color.FromArgb(100, tmpcolor2.R, tmpcolor2.G, tmpcolor2.B)
        End If

        r3 = r2
        tmpsweepangle = CSng((Math.Abs(enumerator.Current) * 360.0F) / m_dblSeriesRangeSumY(0))

        If UBound(m_arrItemsHighlight) >= i Then
          If m_arrItemsHighlight(i) <> "" Then
            Dim tmpdbl1 As Single = (tmpstartangle + (tmpsweepangle / 2)) * Math.PI / 180
            r2.Offset(CInt(Math.Cos(tmpdbl1) * r2.Width * 0.1), CInt(Math.Sin(tmpdbl1) * r2.Height * 0.1))
          End If
        End If

        ' `Using` disposes the path after both the fill and the outline have used it.
        Using tmpPath As GraphicsPath = New GraphicsPath()
          tmpPath.AddArc(r2, tmpstartangle, tmpsweepangle)
          Dim r5 As Rectangle = New Rectangle(CInt(r2.Left + r2.Width / 2 - m_intHoleSize), CInt(r2.Top + r2.Height / 2 - m_intHoleSize), m_intHoleSize * 2, m_intHoleSize * 2)
          tmpPath.AddArc(r5, tmpstartangle + tmpsweepangle, -tmpsweepangle)
          tmpPath.CloseFigure()
          Using br As New LinearGradientBrush(r2, tmpcolor1, tmpcolor2, LinearGradientMode.Vertical)
            _g.g.FillPath(br, tmpPath)
          End Using

          Using p As Pen = New Pen(Color.Black, 2)
            _g.g.DrawPath(p, tmpPath)
          End Using
        End Using

        r2 = r3

        If m_blnShowValues Or m_blnHotSpots Then
          Dim tmplabel As String
          If UBound(m_arrItemsLegend) >= i Then
            tmplabel = m_arrItemsLegend(i)
          Else
            tmplabel = "Item " & CStr(i + 1)
          End If
          ' Here the percentage comes from the sweep angle with `m_strValuesFormat` and a literal
          ' "%": 90 degrees gives 25.
          tmplabel = tmplabel & " (" & CSng(tmpsweepangle * 100 / 360).ToString(m_strValuesFormat) & "%)"
          Dim tmpfloat As Single = CSng(Math.Cos(((tmpstartangle + (tmpsweepangle / 2)) * Math.PI) / 180) * ((r2.Width / 2) + 10))
          Dim tmpsingle2 As Single = CSng(Math.Sin(((tmpstartangle + (tmpsweepangle / 2)) * Math.PI) / 180) * ((r2.Height / 2) + 10))
          ' The doughnut puts captions inside only for slices over 70 degrees and does not check
          ' the placement style, so narrower slices always get side captions.
          If tmpsweepangle > 70 Then
            m_vcc.AddCaption(New ValueCaption(CInt(tmpfloat * 0.7 + r2.Left + r2.Width / 2), CInt(tmpsingle2 * 0.7 + r2.Top + r2.Height / 2), tmplabel, tmpsweepangle))
          Else
            If tmpfloat > 0 Then
              m_vcc.AddCaption(New ValueCaption(CInt(r2.Right + tmpLabelWidth), CInt(tmpsingle2 + r2.Top + r2.Height / 2), tmplabel, CInt(tmpfloat * 0.75 + r2.Left + r2.Width / 2), CInt(tmpsingle2 * 0.75 + r2.Top + r2.Height / 2), tmpsweepangle))
            Else
              m_vcc.AddCaption(New ValueCaption(CInt(r2.Left - tmpLabelWidth), CInt(tmpsingle2 + r2.Top + r2.Height / 2), tmplabel, CInt(tmpfloat * 0.75 + r2.Left + r2.Width / 2), CInt(tmpsingle2 * 0.75 + r2.Top + r2.Height / 2), tmpsweepangle))
            End If
          End If
        End If
        ' The next slice starts where this one ended, so the full series covers 360 degrees when
        ' the sum matches the absolute values.
        tmpstartangle = tmpstartangle + tmpsweepangle
        i = i + 1
      Catch ex As Exception

      End Try
    Loop
  End Sub
End Class
