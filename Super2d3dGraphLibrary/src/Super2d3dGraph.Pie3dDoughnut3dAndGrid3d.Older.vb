' Draws 3D pie and doughnut charts, and the translucent walls and horizontal plane of a 3D grid,
' onto the shared drawing surface _g. Both round charts stack one ellipse per series, each shifted
' by the slant fields and shrunk by m_intDepth. Each ellipse is painted as a stack of layers, from
' the lowest offset k = m_intDepth up to the top face at k = 0, so later layers cover earlier ones
' and a solid rim appears. Every layer walks all values of the series, turning each into a slice
' angle. The m_CalculateColorRamp overloads turn a base color into a front gradient pair and a
' darker shadow pair used for the rim layers.
Imports System.Drawing.Drawing2D

Partial Public Class Super2D3dGraph
    Inherits System.Windows.Forms.UserControl

#Region "3D Gauges"

    ''' <summary>
    ''' Draws one 3D pie per series. Each value's absolute size sets its slice's share of 360
    ''' degrees. Labels are queued in m_vcc only while the top face (k = 0) is drawn.
    ''' </summary>
    Private Sub m_DrawPieGraph3d(ByVal r As Rectangle)
        Dim p As New StringFormat

        Dim gp As New Drawing2D.GraphicsPath
        Dim startAngle As Single, sweepAngle As Single
        Dim arrEnum As IEnumerator
        Dim i As Long
        Dim j As Integer
        Dim captx As Single, capty As Single
        Dim r2, r3 As Rectangle

        Dim q As Single

        ' With no X values there is nothing to lay out, so the method returns before touching the
        ' series arrays.
        If m_lngNumX = 0 Then Exit Sub

        'hay que ver si hay elementos resaltados o no
        Dim blnHighlight As Boolean

        'hay que ver si hay elementos resaltados o no
        For i = 0 To UBound(m_arrItemsHighlight)
            If m_arrItemsHighlight(i) <> "" Then
                blnHighlight = True
                Exit For
            End If
        Next

        ' Reserves m_intDepth pixels of height per series, so stacked pies can sink by their depth
        ' without leaving the rectangle.
        r = New Rectangle(r.Left, r.Top, r.Width, r.Height - m_intDepth * m_arrSeries.Length)

        If blnHighlight = True Then
            ' i is reused here as a scratch value: 10% of the smaller side. For example, 200x100
            ' gives 10, so r shrinks to 190x90 and moves 5 pixels right and down, leaving room for
            ' pulled-out slices.
            i = Math.Min(r.Width, r.Height) * 0.1
            r = New Rectangle(r.Left + (i / 2), r.Top + (i / 2), r.Width - i, r.Height - i)
        End If

        p.Alignment = StringAlignment.Center
        p.LineAlignment = StringAlignment.Center

        q = _g.MeasureString(m_dblSeriesMaxY.ToString("N"), m_ValuesFont).Width


        ' The ellipse for series j is centered on a square of side r.Height and narrowed by the
        ' slant per series. For example, r = (0,0,300,200), slantX 20, slantY 40 and j = 0 give r3
        ' = (50,20,200,160).
        For j = 0 To m_arrSeries.Length - 1
            r3 = New Rectangle(r.Left + r.Width / 2 - r.Height / 2 + m_sngSlantX * j / 2, _
                               r.Top + m_sngSlantY / 2 - m_sngSlantY * j / 2 + m_sngSlantX * j / 2, _
                               r.Height - m_sngSlantX * j, r.Height - m_sngSlantY - m_intDepth * j)
            Dim c1, c2, c1a, c2a As Color

            ' Layers run from the deepest offset up to k = 0, so the top face is painted last and
            ' covers the rim layers beneath it.
            For k As Integer = m_intDepth To 0 Step -1
                i = 0
                arrEnum = m_arrSeries(j).GetEnumerator
                ' In GDI+ 90 degrees points straight down and angles grow clockwise. Drawing each
                ' slice with a negative sweep therefore lays slices out anticlockwise from the
                ' bottom. startAngle shrinks by each sweep, so values 30 and 10 (sum 40) give
                ' sweeps of 270 and 90 degrees.
                startAngle = 90

                While (arrEnum.MoveNext)
                    Try
                        'Calculamos colores
                        If i <= UBound(m_arrSeriesColor) Then
                            ' Colors are only recalculated while i has a matching entry in
                            ' m_arrSeriesColor; past that, the previous value's colors are reused.
                            ' The index passed is the value index i, so slices differ in color and
                            ' every series repeats the same palette. Near the top, the darkening
                            ' shrinks with k: with slantY 40 the threshold is 10, so k = 5 gives
                            ' 0.1 and k = 0 gives 0. From k = 10 down, the fixed 0.2 overload is
                            ' used.
                            If k < m_sngSlantY * 0.25 Then
                                m_CalculateColorRamp(i, c1, c2, c1a, c2a, 0.2 - 0.2 * (m_sngSlantY * 0.25 - k) / (m_sngSlantY * 0.25), True)
                            Else
                                m_CalculateColorRamp(i, c1, c2, c1a, c2a, True)
                            End If
                        End If

                        '###############################
                        'calculamos los angulos 
                        sweepAngle = Math.Abs(arrEnum.Current) * 360.0F / m_dblSeriesRangeSumY(j)

                        'hacerlo por partes, y hacer las uniones, para poder decorarlo cada vez más
                        'primero el primer rectangulo
                        gp.Reset()
                        gp.StartFigure()

                        ' This r2 ignores k, so gp always holds the slice's arc on the top face.
                        ' The radius lines drawn at k = 0 take their end points from it.
                        r2 = New Rectangle(r3.Left, r3.Top, r3.Width, r3.Height)
                        If UBound(m_arrItemsHighlight) >= i _
                        AndAlso m_arrItemsHighlight(i) <> "" Then
                            'ahora hay que desplazar el rectangulo con un angulo, de manera que queda
                            'solo de un radio de anchura
                            Dim rad As Single
                            ' The pull-out direction is the slice's middle angle. The rectangle
                            ' moves by 10% of its width and height along that angle, so the
                            ' ellipse shape is kept.
                            rad = (startAngle - sweepAngle / 2) * Math.PI / (180)
                            r2.Offset(Math.Cos(rad) * r2.Width * 0.1, Math.Sin(rad) * r2.Height * 0.1)
                        End If

                        gp.AddArc(r2, startAngle, -sweepAngle)

                        ' The layer for depth k is the same ellipse moved k pixels down, with the
                        ' same highlight offset as the top arc.
                        r2 = New Rectangle(r3.Left, r3.Top + k, r3.Width, r3.Height)
                        If UBound(m_arrItemsHighlight) >= i _
                        AndAlso m_arrItemsHighlight(i) <> "" Then
                            'ahora hay que desplazar el rectangulo con un angulo, de manera que queda
                            'solo de un radio de anchura
                            Dim rad As Single
                            rad = (startAngle - sweepAngle / 2) * Math.PI / (180)
                            r2.Offset(Math.Cos(rad) * r2.Width * 0.1, Math.Sin(rad) * r2.Height * 0.1)
                        End If

                        ' Rim layers use the shadow pair from the color ramp. Only the top face
                        ' uses the lighter front pair.
                        If k > 0 Then
                            Using br As New LinearGradientBrush(r2, c1a, c2a, LinearGradientMode.Vertical)
                                _g.g.FillPie(br, r2, startAngle, -sweepAngle)
                            End Using
                        Else
                            Using br As New LinearGradientBrush(r2, c1, c2, LinearGradientMode.Vertical)
                                _g.g.FillPie(br, r2, startAngle, -sweepAngle)
                            End Using
                        End If

                        ' The deepest layer is drawn first, and its black outline shows only where
                        ' later layers do not cover it, giving the bottom rim edge.
                        If k = m_intDepth Then
                            'borde del pie
                            Using pn As New Pen(Color.Black)
                                _g.g.DrawPie(pn, r2, startAngle, -sweepAngle)
                            End Using
                        ElseIf k = 0 Then
                            If m_blnShowValues Or m_blnHotSpots Then
                                'esta va sobre un aro
                                captx = r2.Left + r2.Width / 2 + Math.Cos((startAngle - sweepAngle / 2) * Math.PI / (180)) * (r2.Width / 2 + 10)
                                ' Captions sit 10 pixels outside the ellipse along the slice's
                                ' middle angle. They are queued with the slice's sweep rather than
                                ' drawn here.
                                capty = r2.Top + r2.Height / 2 + Math.Sin((startAngle - sweepAngle / 2) * Math.PI / (180)) * (r2.Height / 2 + 10)
                                Dim strCaption As String
                                If UBound(m_arrItemsLegend) >= i Then
                                    strCaption = m_arrItemsLegend(i)
                                Else
                                    strCaption = "Item " & CStr(i + 1)
                                End If
                                ' The percentage uses the same absolute value and series sum as
                                ' the sweep, so the labels of one series add up to 100%.
                                Dim perc As Single = (Math.Abs(arrEnum.Current) / m_dblSeriesRangeSumY(j))
                                strCaption = strCaption & " (" & perc.ToString("p") & ")"
                                m_vcc.AddCaption(New ValueCaption(captx, capty, strCaption, sweepAngle))
                            End If

                            'dibujamos el primer y ultimo radio de pie
                            If gp.PointCount > 0 Then
                                ' The first and last points of the top arc are the slice's two
                                ' corners on the rim. Joining them to the ellipse center draws the
                                ' slice's straight edges.
                                _g.DrawLine(New Pen(Color.Black, 1), CInt(gp.PathPoints(0).X), CInt(gp.PathPoints(0).Y), _
                                                        CSng(r2.Left + r2.Width / 2), CSng(r2.Top + r2.Height / 2))
                                _g.DrawLine(New Pen(Color.Black, 1), CInt(gp.PathPoints(gp.PointCount - 1).X), CInt(gp.PathPoints(gp.PointCount - 1).Y), _
                                                        CSng(r2.Left + r2.Width / 2), CSng(r2.Top + r2.Height / 2))
                            End If
                        Else
                            ' A sweep of -0.01 degrees paints only a dot at each slice boundary
                            ' and one at the center. Repeated for every middle layer, these dots
                            ' stack into the vertical edges of the 3D block.
                            _g.g.DrawArc(New Pen(Color.Black), r2, startAngle, -0.01)
                            _g.g.DrawArc(New Pen(Color.Black), r2, startAngle - sweepAngle, -0.01)
                            _g.DrawLine(New Pen(Color.Black), CSng(r2.Left + r2.Width / 2), CSng(r2.Top + r2.Height / 2), _
                                        CSng(r2.Left + r2.Width / 2), CSng(r2.Top + r2.Height / 2 - 1))
                        End If

                        'resto lo dibujado 
                        startAngle = startAngle - sweepAngle
                        ' startAngle and i advance only at the end of the Try, so a value whose
                        ' drawing throws moves neither forward. The exception is caught and
                        ' discarded.
                        i = i + 1
                    Catch ex As Exception

                    End Try

                End While
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draws one 3D doughnut per series, laid out like m_DrawPieGraph3d. Each slice is filled as a
    ''' ring sector whose inner ellipse takes m_intHoleSize percent of the outer one.
    ''' </summary>
    Private Sub m_DrawDoughnutGraph3d(ByVal r As Rectangle)
        Dim p As New StringFormat

        Dim gp As New Drawing2D.GraphicsPath
        Dim startAngle As Single, sweepAngle As Single
        Dim arrEnum As IEnumerator
        Dim i As Long
        Dim j As Integer
        Dim captx As Single, capty As Single
        Dim r2, r3 As Rectangle

        Dim q As Single

        If m_lngNumX = 0 Then Exit Sub

        'hay que ver si hay elementos resaltados o no
        Dim blnHighlight As Boolean


        'hay que ver si hay elementos resaltados o no
        For i = 0 To UBound(m_arrItemsHighlight)
            If m_arrItemsHighlight(i) <> "" Then
                blnHighlight = True
                Exit For
            End If
        Next

        ' Same reservation and highlight shrink as in the pie: depth per series, then 10% of the
        ' smaller side when any item is highlighted.
        r = New Rectangle(r.Left, r.Top, r.Width, r.Height - m_intDepth * m_arrSeries.Length)

        If blnHighlight = True Then
            i = Math.Min(r.Width, r.Height) * 0.1
            r = New Rectangle(r.Left + (i / 2), r.Top + (i / 2), r.Width - i, r.Height - i)
        End If

        p.Alignment = StringAlignment.Center
        p.LineAlignment = StringAlignment.Center

        q = _g.MeasureString(m_dblSeriesMaxY.ToString("N"), m_ValuesFont).Width

        For j = 0 To m_arrSeries.Length - 1
            ' Series ellipses are stacked exactly as in the pie, so pies and doughnuts share one
            ' layout for the same data.
            r3 = New Rectangle(r.Left + r.Width / 2 - r.Height / 2 + m_sngSlantX * j / 2, _
                               r.Top + m_sngSlantY / 2 - m_sngSlantY * j / 2 + m_sngSlantX * j / 2, _
                               r.Height - m_sngSlantX * j, r.Height - m_sngSlantY - m_intDepth * j)
            Dim c1, c2, c1a, c2a As Color

            ' Deepest layer first, top face at k = 0 last. Colors follow the same ramp as the pie.
            For k As Integer = m_intDepth To 0 Step -1
                i = 0
                arrEnum = m_arrSeries(j).GetEnumerator
                startAngle = 90

                While (arrEnum.MoveNext)
                    Try
                        'Calculamos colores
                        If i <= UBound(m_arrSeriesColor) Then
                            If k < m_sngSlantY * 0.25 Then
                                m_CalculateColorRamp(i, c1, c2, c1a, c2a, 0.2 - 0.2 * (m_sngSlantY * 0.25 - k) / (m_sngSlantY * 0.25), True)
                            Else
                                m_CalculateColorRamp(i, c1, c2, c1a, c2a, True)
                            End If
                        End If

                        '###############################
                        'calculamos los angulos 
                        sweepAngle = Math.Abs(arrEnum.Current) * 360.0F / m_dblSeriesRangeSumY(j)

                        'hacerlo por partes, y hacer las uniones, para poder decorarlo cada vez más
                        'primero el primer rectangulo

                        gp.Reset()
                        gp.StartFigure()

                        ' Unlike the pie, the doughnut's arc rectangle is inset by half the slant
                        ' on each side and already includes the layer offset k.
                        r2 = New Rectangle(r3.Left + m_sngSlantX / 2, r3.Top + k + m_sngSlantY / 2, r3.Width - m_sngSlantX, r3.Height - m_sngSlantY)
                        If UBound(m_arrItemsHighlight) >= i _
                        AndAlso m_arrItemsHighlight(i) <> "" Then
                            'ahora hay que desplazar el rectangulo con un angulo, de manera que queda
                            'solo de un radio de anchura
                            Dim rad As Single
                            rad = (startAngle - sweepAngle / 2) * Math.PI / (180)
                            r2.Offset(Math.Cos(rad) * r2.Width * 0.1, Math.Sin(rad) * r2.Height * 0.1)
                        End If
                        gp.AddArc(r2, startAngle, -sweepAngle)

                        r2 = New Rectangle(r3.Left + m_sngSlantX / 2, r3.Top + k + m_sngSlantY / 2, r3.Width - m_sngSlantX, r3.Height - m_sngSlantY)
                        If UBound(m_arrItemsHighlight) >= i _
                        AndAlso m_arrItemsHighlight(i) <> "" Then
                            'ahora hay que desplazar el rectangulo con un angulo, de manera que queda
                            'solo de un radio de anchura
                            Dim rad As Single
                            rad = (startAngle - sweepAngle / 2) * Math.PI / (180)
                            r2.Offset(Math.Cos(rad) * r2.Width * 0.1, Math.Sin(rad) * r2.Height * 0.1)
                        End If
                        ' gp2 is built anew for every slice and layer and disposed at the end of
                        ' the iteration.
                        Dim gp2 As New Drawing2D.GraphicsPath

                        'primero el agujero
                        Dim r5 As Rectangle = New Rectangle(r2.Left + r2.Width / 2 - (r2.Width * m_intHoleSize / 200), _
                                                                                       r2.Top + r2.Height / 2 - (r2.Height * m_intHoleSize / 200), _
                                                                                       r2.Width * m_intHoleSize / 100, _
                                                                                       r2.Height * m_intHoleSize / 100)

                        ' The hole is centered in r2 at m_intHoleSize percent of its size. For
                        ' example, r2 of 200x160 with hole size 50 gives a 100x80 ellipse inset by
                        ' 50 and 40. This arc runs from the slice's end angle forward to its start
                        ' angle.
                        gp2.AddArc(r5, startAngle - sweepAngle, sweepAngle)
                        Dim ptx1, pty1, ptx2, pty2 As Integer
                        ' The first point of the inner arc lies at startAngle - sweepAngle and the
                        ' last at startAngle. They are saved before the outer arc is appended to
                        ' the same path.
                        If gp2.PointCount > 0 Then
                            ptx1 = CInt(gp2.PathPoints(0).X)
                            pty1 = CInt(gp2.PathPoints(0).Y)
                            ptx2 = CInt(gp2.PathPoints(gp2.PointCount - 1).X)
                            pty2 = CInt(gp2.PathPoints(gp2.PointCount - 1).Y)
                        Else
                            ptx1 = 0
                            pty1 = 0
                            ptx2 = 0
                            pty2 = 0
                        End If
                        'primero de afuera para adentru
                        gp2.AddArc(r2, startAngle, -sweepAngle)
                        'cerramos la figura
                        gp2.CloseFigure()
                        ' Within one figure GDI+ joins the inner arc to the outer arc with a
                        ' straight line. After CloseFigure, the filled shape is a ring sector
                        ' instead of a wedge.
                        If k > 0 Then
                            _g.FillPath(New LinearGradientBrush(r2, c1a, c2a, LinearGradientMode.Vertical), gp2)
                        Else
                            _g.FillPath(New LinearGradientBrush(r2, c1, c2, LinearGradientMode.Vertical), gp2)
                        End If

                        ' The bottom layer's outline traces the whole ring sector, both arcs and
                        ' both cut edges.
                        If k = m_intDepth Then
                            'borde del pie
                            _g.DrawPath(New Pen(Color.Black), gp2)
                        ElseIf k = 0 Then
                            If m_blnShowValues Or m_blnHotSpots Then
                                'esta va sobre un aro
                                captx = r2.Left + r2.Width / 2 + Math.Cos((startAngle - sweepAngle / 2) * Math.PI / (180)) * (r2.Width / 2 + 10)
                                capty = r2.Top + r2.Height / 2 + Math.Sin((startAngle - sweepAngle / 2) * Math.PI / (180)) * (r2.Height / 2 + 10)
                                Dim strCaption As String
                                If UBound(m_arrItemsLegend) >= i Then
                                    strCaption = m_arrItemsLegend(i)
                                Else
                                    strCaption = "Item " & CStr(i + 1)
                                End If
                                Dim perc As Single = (Math.Abs(arrEnum.Current) / m_dblSeriesRangeSumY(j))
                                strCaption = strCaption & " (" & perc.ToString("p") & ")"
                                m_vcc.AddCaption(New ValueCaption(captx, capty, strCaption, sweepAngle))
                            End If


                            'dibujamos el primer y ultimo radio de pie
                            If gp.PointCount > 0 And ptx1 <> 0 And pty1 <> 0 And ptx2 <> 0 And pty2 <> 0 Then
                                ' Each outer corner of the top arc is joined to the inner corner
                                ' at the same angle. The lines are drawn only when the hole arc
                                ' produced points and none of the four saved coordinates is zero.
                                _g.DrawLine(New Pen(Color.Black, 1), CInt(gp.PathPoints(0).X), CInt(gp.PathPoints(0).Y), _
                                                        ptx2, pty2)
                                _g.DrawLine(New Pen(Color.Black, 1), CInt(gp.PathPoints(gp.PointCount - 1).X), CInt(gp.PathPoints(gp.PointCount - 1).Y), _
                                                        ptx1, pty1)
                            End If
                        Else
                            ' Dots at the slice boundaries on both the outer and the hole ellipse
                            ' stack through the middle layers into the vertical edges of the
                            ' sector.
                            _g.g.DrawArc(New Pen(Color.Black), r2, startAngle, -0.01)
                            _g.g.DrawArc(New Pen(Color.Black), r2, startAngle - sweepAngle, -0.01)
                            _g.g.DrawArc(New Pen(Color.Black), r5, startAngle, -0.01)
                            _g.g.DrawArc(New Pen(Color.Black), r5, startAngle - sweepAngle, -0.01)
                        End If
                        ' The string format and measured width set at the top are not read
                        ' anywhere in this method.
                        gp2.Dispose()

                        'resto lo dibujado 
                        startAngle = startAngle - sweepAngle
                        i = i + 1
                    Catch ex As Exception

                    End Try

                End While
            Next
        Next

    End Sub

    ''' <summary>
    ''' Runs only when the series reach below zero and surface mode is on. It shades a translucent
    ''' horizontal plane with its front and right faces, reusing the class-level path gp.
    ''' </summary>
    Private Sub m_DrawGrid3d_End(ByVal r As Rectangle)
        If m_dblSeriesMinY < 0 And m_blnSurface = True Then
            gp = New GraphicsPath
            ' medio is the back-edge height of the plane. It takes m_dblSeriesMiddleY's share of
            ' the range of the height left after the slant, measured up from the bottom. For
            ' example, bottom 300, height 200, slant 20, middle 30 and range 100 give 300 - 20 -
            ' 0.3 x 180 = 226.
            Dim medio As Integer = r.Bottom - m_sngSlantY - m_dblSeriesMiddleY / m_dblSeriesRangeY * (r.Height - m_sngSlantY)
            gp.StartFigure()
            ' The top face is a parallelogram: its front edge sits slantY lower and runs from the
            ' left edge to slantX short of the right. Its back edge is shifted slantX to the
            ' right.
            gp.AddLine(CSng(r.Left), CSng(medio + m_sngSlantY), CSng(r.Left + m_sngSlantX), CSng(medio))
            gp.AddLine(CSng(r.Left + m_sngSlantX), CSng(medio), CSng(r.Right), CSng(medio))
            gp.AddLine(CSng(r.Right - m_sngSlantX), CSng(medio + m_sngSlantY), CSng(r.Left), CSng(medio + m_sngSlantY))
            gp.CloseFigure()
            _g.FillPath(New SolidBrush(Color.FromArgb(64, 148, 232, 255)), gp)
            _g.DrawLine(New Pen(Color.Black, 1), CInt(r.Right - m_sngSlantX), CInt(medio + m_sngSlantY), r.Left, CInt(medio + m_sngSlantY))

            ' Front face, from the plane's front edge down to the bottom, filled with a vertical
            ' gradient over the path bounds.
            gp.Reset()
            gp.StartFigure()
            gp.AddLine(CSng(r.Left), CSng(medio + m_sngSlantY), CSng(r.Right - m_sngSlantX), CSng(medio + m_sngSlantY))
            gp.AddLine(CSng(r.Right - m_sngSlantX), CSng(medio + m_sngSlantY), CSng(r.Right - m_sngSlantX), CSng(r.Bottom))
            gp.AddLine(CSng(r.Right - m_sngSlantX), CSng(r.Bottom), CSng(r.Left), CSng(r.Bottom))
            gp.CloseFigure()
            _g.FillPath(New LinearGradientBrush(gp.GetBounds, Color.FromArgb(64, 148, 232, 255), Color.FromArgb(64, 128, 192, 255), LinearGradientMode.Vertical), gp)

            ' Right-side face, joining the front and back right edges from the plane down to the
            ' bottom. It is the only face that gets a full outline.
            gp.Reset()
            gp.StartFigure()
            gp.AddLine(CSng(r.Right - m_sngSlantX), CSng(medio + m_sngSlantY), CSng(r.Right), CSng(medio))
            gp.AddLine(CSng(r.Right), CSng(medio), CSng(r.Right), CSng(r.Bottom - m_sngSlantY))
            gp.AddLine(CSng(r.Right), CSng(r.Bottom - m_sngSlantY), CSng(r.Right - m_sngSlantX), CSng(r.Bottom))
            gp.CloseFigure()
            _g.FillPath(New SolidBrush(Color.FromArgb(64, 88, 152, 255)), gp)

            _g.DrawPath(New Pen(Color.Black), gp)

        End If
    End Sub

    ''' <summary>
    ''' Draws the ceiling and right wall of the grid box as slanted parallelograms. With NOWALLS
    ''' nothing is drawn; with VISIBLE the faces are also tinted; any other style draws outlines
    ''' only.
    ''' </summary>
    Private Sub m_DrawGrid3d_Box(ByVal r As Rectangle)
        If m_WallsStyle <> STYLEWALLS.STYLEWALLS_NOWALLS Then
            gp = New GraphicsPath
            gp.StartFigure()
            ' The top face runs from the front-left corner, lowered by slantY, to the back-left
            ' shifted by slantX, then to the top-right and back to the front-right.
            gp.AddLine(CSng(r.Left), CSng(r.Top + m_sngSlantY), CSng(r.Left + m_sngSlantX), CSng(r.Top))
            gp.AddLine(CSng(r.Left + m_sngSlantX), CSng(r.Top), CSng(r.Right), CSng(r.Top))
            gp.AddLine(CSng(r.Right), CSng(r.Top), CSng(r.Right - m_sngSlantX), CSng(r.Top + m_sngSlantY))
            gp.CloseFigure()
            If m_WallsStyle = STYLEWALLS.STYLEWALLS_VISIBLE Then
                _g.FillPath(New SolidBrush(Color.FromArgb(64, 148, 232, 255)), gp)
            End If
            _g.DrawPath(New Pen(Color.Black), gp)

            'dibujo la esquina de la derecha
            gp.Reset()
            ' The right wall's four corners come from the slant, so it meets the top face along
            ' its right edge.
            gp.StartFigure()
            gp.AddLine(CSng(r.Right - m_sngSlantX), CSng(r.Top + m_sngSlantY), CSng(r.Right), CSng(r.Top))
            gp.AddLine(CSng(r.Right), CSng(r.Top), CSng(r.Right), CSng(r.Bottom - m_sngSlantY))
            gp.AddLine(CSng(r.Right), CSng(r.Bottom - m_sngSlantY), CSng(r.Right - m_sngSlantX), CSng(r.Bottom))
            gp.CloseFigure()
            If m_WallsStyle = STYLEWALLS.STYLEWALLS_VISIBLE Then
                _g.FillPath(New SolidBrush(Color.FromArgb(64, 88, 152, 255)), gp)
            End If
            _g.DrawPath(New Pen(Color.Black), gp)
        End If
    End Sub

    ''' <summary>
    ''' With m_blnSolidColor both front colors equal the base color. Otherwise the front pair spans
    ''' 20% darker to 20% lighter than the base. The shadow pair is each front color darkened
    ''' another 20%, with alpha 128 or opaque depending on the flag.
    ''' </summary>
    Private Sub m_CalculateColorRamp(ByVal serie As Integer, ByRef c1 As Color, ByRef c2 As Color, ByRef c1a As Color, ByRef c2a As Color, ByVal blnSombraTransparente As Boolean)
        If m_blnSolidColor Then
            c1 = m_arrSeriesColor(serie)
            c2 = c1
        Else
            c1 = ControlPaint.Dark(m_arrSeriesColor(serie), 0.2)
            c2 = ControlPaint.Light(m_arrSeriesColor(serie), 0.2)
        End If

        ' The shadow colors derive from c1 and c2 rather than from the base, so in gradient mode
        ' the darker end is darkened twice.
        Dim ca As Color = ControlPaint.Dark(c1, 0.2)
        Dim cb As Color = ControlPaint.Dark(c2, 0.2)

        If blnSombraTransparente Then
            c1a = Color.FromArgb(128, ca.R, ca.G, ca.B)
            c2a = Color.FromArgb(128, cb.R, cb.G, cb.B)
        Else
            c1a = Color.FromArgb(255, ca.R, ca.G, ca.B)
            c2a = Color.FromArgb(255, cb.R, cb.G, cb.B)
        End If
    End Sub

    ''' <summary>
    ''' Same as the index overload, but every darken and lighten step uses the given percentage. The
    ''' pie and doughnut top layers pass a percentage that falls to 0 at k = 0.
    ''' </summary>
    Private Sub m_CalculateColorRamp(ByVal serie As Integer, ByRef c1 As Color, ByRef c2 As Color, ByRef c1a As Color, ByRef c2a As Color, ByVal percentage As Single, ByVal blnSombraTransparente As Boolean)
        If m_blnSolidColor Then
            c1 = m_arrSeriesColor(serie)
            c2 = c1
        Else
            c1 = ControlPaint.Dark(m_arrSeriesColor(serie), percentage)
            c2 = ControlPaint.Light(m_arrSeriesColor(serie), percentage)
        End If

        Dim ca As Color = ControlPaint.Dark(c1, percentage)
        Dim cb As Color = ControlPaint.Dark(c2, percentage)

        If blnSombraTransparente Then
            c1a = Color.FromArgb(128, ca.R, ca.G, ca.B)
            c2a = Color.FromArgb(128, cb.R, cb.G, cb.B)
        Else
            c1a = Color.FromArgb(255, ca.R, ca.G, ca.B)
            c2a = Color.FromArgb(255, cb.R, cb.G, cb.B)
        End If
    End Sub

    ''' <summary>
    ''' Same as the index overload with a fixed 0.2, but takes the base color directly instead of
    ''' looking it up in m_arrSeriesColor.
    ''' </summary>
    Private Sub m_CalculateColorRamp(ByVal color As Color, ByRef c1 As Color, ByRef c2 As Color, ByRef c1a As Color, ByRef c2a As Color, ByVal blnSombraTransparente As Boolean)
        If m_blnSolidColor Then
            c1 = color
            c2 = c1
        Else
            c1 = ControlPaint.Dark(color, 0.2)
            c2 = ControlPaint.Light(color, 0.2)
        End If

        Dim ca As Color = ControlPaint.Dark(c1, 0.2)
        Dim cb As Color = ControlPaint.Dark(c2, 0.2)

        If blnSombraTransparente Then
            c1a = Color.FromArgb(128, ca.R, ca.G, ca.B)
            c2a = Color.FromArgb(128, cb.R, cb.G, cb.B)
        Else
            c1a = Color.FromArgb(255, ca.R, ca.G, ca.B)
            c2a = Color.FromArgb(255, cb.R, cb.G, cb.B)
        End If
    End Sub

#End Region
End Class
