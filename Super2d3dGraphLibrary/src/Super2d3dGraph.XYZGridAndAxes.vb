' Draws the frame pieces of the XYZ chart onto the shared _g Graphics: an overlay line for
' m_arrCalculation, a translucent block below the zero level, the wall box, and divider lines,
' ticks and labels for each axis. The box, dividers and labels project their points through
' m_transformToXY. That method rotates by three cached angles and then either maps the recorded
' extent onto the plot rectangle or, when scaling is off, widens that extent through
' m_checkBoundaries. Calls with blnDraw False compute the same geometry without painting, so an
' unscaled pass can size the picture before a scaled pass draws it. The gp path field is shared
' and reset between figures, and the label routines reset _g's transform after each label.
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms.Design
Imports Microsoft.Win32
Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

    ''' <summary>
    ''' Plots m_arrCalculation as a polyline across m_lngNumX slots of the plot rectangle. Each
    ''' value becomes a pixel offset above the baseline row dblY1 and is drawn at dblY1 minus that
    ''' offset. Entries not above Double.MinValue are skipped, but X still advances past them, so
    ''' the line bridges the gap from the last drawn point. Exits at once when m_lngNumX is 0, which
    ''' also keeps the slot width from dividing by zero.
    ''' </summary>
    Private Sub m_DrawCalculationAverageVertical(ByVal r As Rectangle)
        Dim lngNumValues As Integer
        Dim dblx1 As Double
        Dim dblY1 As Long
        Dim dblY2 As Long
        Dim dblX2 As Double
        Dim indexNumValue As Integer
        Dim sngX2interval As Double
        Dim dblx1lastValue As Long

        If m_lngNumX = 0 Then Exit Sub
        lngNumValues = UBound(m_arrSeries)
        ' Baseline pixel row: the bottom edge raised by m_dblSeriesMiddleY's share of the range.
        ' E.g. bottom 300, height 200, middle 25, range 100 gives 300 − 50 = 250.
        dblY1 = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
        If m_lngStyle = STYLE2D3D.STYLE2D_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID Or m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER Or m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR Then
            ' Bar-like styles centre each point in its slot: a width of 400 with 4 slots gives an
            ' interval of 100 and a first X at left + 50.
            sngX2interval = CDbl(r.Width) / CDbl(m_lngNumX)
            dblX2 = r.Left + sngX2interval / 2
        ElseIf m_lngStyle = STYLE2D3D.STYLE2D_POINT Then
            sngX2interval = CDbl(r.Width) / CDbl(m_lngNumX)
            ' Point style keeps the slot width but starts 15 px in from the left edge instead of
            ' at the slot centre.
            dblX2 = r.Left + 15
        End If
        ' Long.MinValue marks that no point has been placed yet, so the first valid value starts the line
        ' without drawing a segment.
        dblx1lastValue = Long.MinValue
        ' Starts one interval behind the first X so the segment start is defined; the first valid
        ' point overwrites it before any line is drawn.
        dblx1 = dblX2 - sngX2interval
        For indexNumValue = 0 To UBound(m_arrCalculation)
            Try
                If m_arrCalculation(indexNumValue) > Double.MinValue Then
                    ' Offset above the baseline in pixels: (value − min)/range·height minus the
                    ' baseline's own offset. With min 0, range 100, height 200 and middle 25, a
                    ' value of 75 gives 150 − 50 = 100, drawn at row 250 − 100 = 150.
                    dblY2 = CLng((m_arrCalculation(indexNumValue) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
                    If dblx1lastValue <> Long.MinValue Then _g.DrawLine(m_CalculationLineStyle, CSng(dblx1), CSng(dblY1 - dblx1lastValue), CSng(dblX2), CSng(dblY1 - dblY2))
                    dblx1lastValue = dblY2
                    ' dblx1 moves only on drawn points, so the next segment starts from the last
                    ' valid point rather than from a skipped slot.
                    dblx1 = dblX2
                End If
                ' Advances once per index whether or not the value was drawn, keeping each value
                ' aligned with its own slot.
                dblX2 = dblX2 + sngX2interval
            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Paints a translucent block from the zero level down to the plot bottom when the series dips
    ''' below zero in surface mode. The block has three faces: the top face at zero as a slanted
    ''' parallelogram, the front face with a vertical gradient, and the right side face. Each face
    ''' is built in the shared gp path, which is reset between faces. All fills use alpha 64 so what
    ''' lies beneath shows through, and any exception is swallowed.
    ''' </summary>
    Private Sub m_DrawGrid3d_End(ByVal r As Rectangle)
        Try
            If (r.Height < 1) Or (r.Width < 1) Then Exit Sub
            If m_dblSeriesMinY < 0 And m_blnSurface Then
                gp = New GraphicsPath
                ' Zero-level row on the back plane, with the slant offset removed from the usable
                ' height. E.g. bottom 300, height 200, slant Y 20 and middle/range 0.25 give 300 −
                ' 20 − 45 = 235; the front edge then sits at 235 + 20 = 255.
                Dim sngY As Integer = CInt(r.Bottom - m_sngSlantY - (m_dblSeriesMiddleY / m_dblSeriesRangeY * (r.Height - m_sngSlantY)))
                gp.StartFigure()
                ' Top face corners run front-left, back-left, back-right, front-right. The front
                ' corners are offset down by slant Y and left by slant X, and the figure closes
                ' back to the start.
                gp.AddLine(CSng(r.Left), sngY + m_sngSlantY, r.Left + m_sngSlantX, CSng(sngY))
                gp.AddLine(r.Left + m_sngSlantX, CSng(sngY), CSng(r.Right), CSng(sngY))
                gp.AddLine(CSng(r.Right - m_sngSlantX), sngY + m_sngSlantY, CSng(r.Left), sngY + m_sngSlantY)
                gp.CloseFigure()
                Using br As New SolidBrush(Color.FromArgb(64, 148, 232, 255))
                    _g.FillPath(br, gp)
                End Using
                Using pn As New Pen(Color.Black, 1)
                    ' Front edge of the zero plane, drawn in solid black over the translucent
                    ' fill.
                    _g.DrawLine(pn, CSng(r.Right - m_sngSlantX), CSng(sngY + m_sngSlantY), CSng(r.Left), CSng(sngY + m_sngSlantY))
                End Using
                gp.Reset()
                gp.StartFigure()
                ' Front face: from the zero level's front edge down to r.Bottom, spanning the left
                ' edge to right minus slant X.
                gp.AddLine(CSng(r.Left), sngY + m_sngSlantY, CSng(r.Right - m_sngSlantX), CSng(sngY + m_sngSlantY))
                gp.AddLine(CSng(r.Right - m_sngSlantX), CSng(sngY + m_sngSlantY), CSng(r.Right - m_sngSlantX), CSng(r.Bottom))
                gp.AddLine(CSng(r.Right - m_sngSlantX), CSng(r.Bottom), CSng(r.Left), CSng(r.Bottom))
                gp.CloseFigure()
                ' The gradient bounds come from the path, so the vertical fade spans just the
                ' front face.
                Using lgb As New LinearGradientBrush(gp.GetBounds(), Color.FromArgb(64, 148, 232, 255), Color.FromArgb(64, 128, 192, 255), LinearGradientMode.Vertical)
                    _g.FillPath(lgb, gp)
                End Using
                gp.Reset()
                gp.StartFigure()
                ' Right side face: joins the front face's right edge to the back plane's right
                ' edge, from the zero level down to the bottom.
                gp.AddLine(CSng(r.Right - m_sngSlantX), sngY + m_sngSlantY, CSng(r.Right), CSng(sngY))
                gp.AddLine(CSng(r.Right), CSng(sngY), CSng(r.Right), CSng(r.Bottom - m_sngSlantY))
                gp.AddLine(CSng(r.Right), CSng(r.Bottom - m_sngSlantY), CSng(r.Right - m_sngSlantX), CSng(r.Bottom))
                gp.CloseFigure()
                Using br As New SolidBrush(Color.FromArgb(64, 88, 152, 255))
                    _g.FillPath(br, gp)
                End Using
                ' Only the side face gets an outline, drawn with m_penBlack.
                _g.DrawPath(m_penBlack, gp)
                gp.Dispose()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws the enabled axis labels in Y, Z, X order and then the wall box. With blnDraw False
    ''' nothing is painted, but every projection still runs. An unscaled pass therefore records the
    ''' extent of the labels and the box through m_transformToXY.
    ''' </summary>
    Private Sub m_DrawGridXYZ_End(ByVal r As Rectangle, ByVal blnDraw As Boolean, ByVal blnAcum As Boolean)
        If m_blnYAxis Then m_DrawGridXYZ_YAxis_Labels(blnDraw, blnAcum, CType(r, RectangleF))
        If m_blnZAxis Then m_DrawGridXYZ_ZAxis_Labels(blnDraw, blnAcum, r)
        If m_blnXAxis Then m_DrawGridXYZ_XAxis_Labels(blnDraw, blnAcum, r)
        m_DrawGridXYZ_Box(r, blnDraw)
    End Sub

    ''' <summary>
    ''' Builds three faces of a cube spanning r.Width by r.Height by r.Width model units: the face
    ''' at y = r.Height, the face at x = 0 and the face at z = 0. Each face is four projected
    ''' corners joined into a closed path. STYLEWALLS_VISIBLE fills the faces translucent and
    ''' outlines them, STYLEWALLS_BOXED only outlines them, and other styles skip the method. The
    ''' corners are still projected when blnDraw is False, so their extent gets recorded.
    ''' </summary>
    Private Sub m_DrawGridXYZ_Box(ByVal r As Rectangle, ByVal blnDraw As Boolean)
        If m_WallsStyle = STYLEWALLS.STYLEWALLS_BOXED Or m_WallsStyle = STYLEWALLS.STYLEWALLS_VISIBLE Then
            gp = New GraphicsPath
            gp.StartFigure()
            Dim v1 As PointF = m_transformToXY(CType(r, RectangleF), 0, r.Height, r.Width)
            Dim v2 As PointF = m_transformToXY(CType(r, RectangleF), r.Width, r.Height, r.Width)
            Dim v3 As PointF = m_transformToXY(CType(r, RectangleF), r.Width, r.Height, 0)
            Dim v4 As PointF = m_transformToXY(CType(r, RectangleF), 0, r.Height, 0)
            ' Three lines plus CloseFigure give the fourth edge back to v1.
            gp.AddLine(v1.X, v1.Y, v2.X, v2.Y)
            gp.AddLine(v2.X, v2.Y, v3.X, v3.Y)
            gp.AddLine(v3.X, v3.Y, v4.X, v4.Y)
            gp.CloseFigure()
            If blnDraw Then
                If m_WallsStyle = STYLEWALLS.STYLEWALLS_VISIBLE Then
                    Using br As New SolidBrush(Color.FromArgb(64, 148, 232, 255))
                        _g.FillPath(br, gp)
                    End Using
                End If
                _g.DrawPath(m_GridLineStyle, gp)
            End If
            ' gp is a shared field; Reset empties it so the next face does not include the
            ' previous one.
            gp.Reset()
            gp.StartFigure()
            v1 = m_transformToXY(CType(r, RectangleF), 0, 0, r.Width)
            v2 = m_transformToXY(CType(r, RectangleF), 0, r.Height, r.Width)
            v3 = m_transformToXY(CType(r, RectangleF), 0, r.Height, 0)
            v4 = m_transformToXY(CType(r, RectangleF), 0, 0, 0)
            gp.AddLine(v1.X, v1.Y, v2.X, v2.Y)
            gp.AddLine(v2.X, v2.Y, v3.X, v3.Y)
            gp.AddLine(v3.X, v3.Y, v4.X, v4.Y)
            gp.CloseFigure()
            If blnDraw Then
                If m_WallsStyle = STYLEWALLS.STYLEWALLS_VISIBLE Then
                    ' The x = 0 and z = 0 faces use a darker tint than the y = r.Height face.
                    Using br As New SolidBrush(Color.FromArgb(64, 88, 152, 255))
                        _g.FillPath(br, gp)
                    End Using
                End If
                _g.DrawPath(m_GridLineStyle, gp)
            End If
            gp.Reset()
            gp.StartFigure()
            v1 = m_transformToXY(CType(r, RectangleF), 0, 0, 0)
            v2 = m_transformToXY(CType(r, RectangleF), 0, r.Height, 0)
            v3 = m_transformToXY(CType(r, RectangleF), r.Width, r.Height, 0)
            v4 = m_transformToXY(CType(r, RectangleF), r.Width, 0, 0)
            gp.AddLine(v1.X, v1.Y, v2.X, v2.Y)
            gp.AddLine(v2.X, v2.Y, v3.X, v3.Y)
            gp.AddLine(v3.X, v3.Y, v4.X, v4.Y)
            gp.CloseFigure()
            If blnDraw Then
                If m_WallsStyle = STYLEWALLS.STYLEWALLS_VISIBLE Then
                    Using br As New SolidBrush(Color.FromArgb(64, 88, 152, 255))
                        _g.FillPath(br, gp)
                    End Using
                End If
                _g.DrawPath(m_GridLineStyle, gp)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Widens the recorded projected extent (m_XYZ_minX/maxX/minY/maxY) to include one point;
    ''' m_transformToXY later maps that extent onto the plot rectangle. Nothing here shrinks the
    ''' extent, and in composite mode it is left as it is.
    ''' </summary>
    Private Sub m_checkBoundaries(ByVal dx As Double, ByVal dy As Double)
        If m_blnCompositeMode Then Exit Sub
        If dx < m_XYZ_minX Then m_XYZ_minX = dx
        If dx > m_XYZ_maxX Then m_XYZ_maxX = dx
        If dy < m_XYZ_minY Then m_XYZ_minY = dy
        If dy > m_XYZ_maxY Then m_XYZ_maxY = dy
    End Sub

    ''' <summary>
    ''' Projects a model point (x, y, z) to 2D by rotating about Z, then Y, then X, and dropping
    ''' depth. Sines and cosines are cached and recomputed only when an angle differs from the value
    ''' last used, so repeated calls cost only the products. Angles are in radians. With all angles
    ''' 0, dx = x and dy = y, which gives a flat front view.
    ''' </summary>
    Private Function m_transformToXY(ByVal r As RectangleF, ByVal x As Double, ByVal y As Double, ByVal z As Double) As PointF
        If m_XYZ_XAngle_LastValue <> m_XYZ_XAngle Then
            m_XYZ_XAngle_LastValue = m_XYZ_XAngle
            m_XYZ_cosXAngle = Math.Cos(m_XYZ_XAngle)
            m_XYZ_sinXAngle = Math.Sin(m_XYZ_XAngle)
        End If
        If m_XYZ_YAngle_LastValue <> m_XYZ_YAngle Then
            m_XYZ_YAngle_LastValue = m_XYZ_YAngle
            m_XYZ_cosYAngle = Math.Cos(m_XYZ_YAngle)
            m_XYZ_sinYAngle = Math.Sin(m_XYZ_YAngle)
        End If
        If m_XYZ_ZAngle_LastValue <> m_XYZ_ZAngle Then
            m_XYZ_ZAngle_LastValue = m_XYZ_ZAngle
            m_XYZ_cosZAngle = Math.Cos(m_XYZ_ZAngle)
            m_XYZ_sinZAngle = Math.Sin(m_XYZ_ZAngle)
        End If
        Dim dx As Double = (m_XYZ_cosYAngle * (m_XYZ_sinZAngle * y + m_XYZ_cosZAngle * x) - m_XYZ_sinYAngle * z)
        Dim dy As Double = (m_XYZ_sinXAngle * (m_XYZ_cosYAngle * z + m_XYZ_sinYAngle * (m_XYZ_sinZAngle * y + m_XYZ_cosZAngle * x)) + m_XYZ_cosXAngle * (m_XYZ_cosZAngle * y - m_XYZ_sinZAngle * x))
        ' Scaled mode maps the recorded extent onto r and flips Y so larger values go up. E.g. an
        ' X extent of −50..150 with width 400 and dx 50 gives (50 + 50)·400/200 = 200 px from
        ' r.Left.
        If m_XYZ_applyScale Then
            dx = ((dx - m_XYZ_minX) * r.Width / (m_XYZ_maxX - m_XYZ_minX))
            dx = r.Left + dx
            dy = ((dy - m_XYZ_minY) * r.Height / (m_XYZ_maxY - m_XYZ_minY))
            dy = r.Bottom - dy
        Else
            ' Unscaled mode returns raw projected units and grows the extent instead; this is how
            ' measuring passes size the picture.
            m_checkBoundaries(dx, dy)
        End If
        Return New PointF(CSng(dx), CSng(dy))
    End Function

    ''' <summary>
    ''' Applies the same rotation as m_transformToXY and also returns the rotated depth dz, with no
    ''' scaling and no extent update. It shares the cached sines and cosines, so whichever method
    ''' runs first after an angle change refreshes them for both. With all angles 0 the result
    ''' equals (x, y, z).
    ''' </summary>
    Private Function m_transformVector(ByVal x As Double, ByVal y As Double, ByVal z As Double) As vector
        If m_XYZ_XAngle_LastValue <> m_XYZ_XAngle Then
            m_XYZ_XAngle_LastValue = m_XYZ_XAngle
            m_XYZ_cosXAngle = Math.Cos(m_XYZ_XAngle)
            m_XYZ_sinXAngle = Math.Sin(m_XYZ_XAngle)
        End If
        If m_XYZ_YAngle_LastValue <> m_XYZ_YAngle Then
            m_XYZ_YAngle_LastValue = m_XYZ_YAngle
            m_XYZ_cosYAngle = Math.Cos(m_XYZ_YAngle)
            m_XYZ_sinYAngle = Math.Sin(m_XYZ_YAngle)
        End If
        If m_XYZ_ZAngle_LastValue <> m_XYZ_ZAngle Then
            m_XYZ_ZAngle_LastValue = m_XYZ_ZAngle
            m_XYZ_cosZAngle = Math.Cos(m_XYZ_ZAngle)
            m_XYZ_sinZAngle = Math.Sin(m_XYZ_ZAngle)
        End If
        Dim dx As Double = (m_XYZ_cosYAngle * (m_XYZ_sinZAngle * y + m_XYZ_cosZAngle * x) - m_XYZ_sinYAngle * z)
        Dim dy As Double = (m_XYZ_sinXAngle * (m_XYZ_cosYAngle * z + m_XYZ_sinYAngle * (m_XYZ_sinZAngle * y + m_XYZ_cosZAngle * x)) + m_XYZ_cosXAngle * (m_XYZ_cosZAngle * y - m_XYZ_sinZAngle * x))
        Dim dz As Double = (m_XYZ_cosXAngle * (m_XYZ_cosYAngle * z + m_XYZ_sinYAngle * (m_XYZ_sinZAngle * y + m_XYZ_cosZAngle * x)) - m_XYZ_sinXAngle * (m_XYZ_cosZAngle * y - m_XYZ_sinZAngle * x))
        Return New vector(CSng(dx), CSng(dy), CSng(dz))
    End Function
#Region "XYZ Axes"
    ''' <summary>
    ''' Draws divider lines and ticks for the Y axis at model heights between 0 and r.Height.
    ''' Positions come either from m_YAxisValues mapped through the series Y range or from even
    ''' steps. The loop includes its upper bound, so N regular dividers give N + 1 lines. Custom
    ''' mode without values draws nothing.
    ''' </summary>
    Private Sub m_DrawGridXYZ_YAxis(ByVal blnDraw As Boolean, ByVal r As RectangleF)
        Dim indexLabels As Integer
        If m_YAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
            If m_YAxisValues Is Nothing Then
                Exit Sub
            Else
                indexLabels = UBound(m_YAxisValues)
            End If
        Else
            ' Regular mode: e.g. 4 dividers, height 200, direction 1 and start 0 give heights 0,
            ' 50, 100, 150 and 200.
            indexLabels = CInt(m_lngNumDividersY)
            If indexLabels = 0 Then indexLabels = 10
        End If
        Dim indexDividers As Integer
        Dim p1, p2 As PointF
        Dim value As Double
        For indexDividers = 0 To indexLabels
            If m_YAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                ' Maps a custom value into model height: with min 0, range 100 and height 200, a
                ' value of 25 sits at start + direction·50.
                value = m_YAxisStart + m_YAxisDirection * (m_YAxisValues(indexDividers) - m_dblSeriesMinY) * r.Height / m_dblSeriesRangeY
            Else
                value = m_YAxisStart + (m_YAxisDirection * indexDividers) * r.Height / indexLabels
            End If
            p1 = m_transformToXY(r, r.Width, value, 0)
            p2 = m_transformToXY(r, r.Width, value, r.Width)
            ' Draw breaks
            If m_blnShowDividersY Then
                ' Each divider runs along depth at x = r.Width from z = 0 to z = r.Width, then
                ' along x at z = r.Width back to x = 0.
                If blnDraw Then _g.DrawLine(m_GridLineStyle, p1, p2)
                p1 = m_transformToXY(r, 0, value, r.Width)
                If blnDraw Then _g.DrawLine(m_GridLineStyle, p2, p1)
            End If
            ' Draw labels
            p1 = m_transformToXY(r, 0, value, r.Width)
            If m_blnYAxisRightSide Then
                ' In a measuring pass, reserves room for the label by growing the extent 5 +
                ' m_sngYAxisWidth beyond the anchor on the side where labels sit.
                If blnDraw = False Then m_checkBoundaries(p1.X + 5 + m_sngYAxisWidth, p1.Y)
            Else
                If blnDraw = False Then m_checkBoundaries(p1.X - m_sngYAxisWidth - 5, p1.Y)
            End If
            If m_YAxisTickLength <> 0 Then
                ' The tick sticks out past x = 0 by m_YAxisTickLength model units at the z =
                ' r.Width edge.
                p1 = m_transformToXY(r, -m_YAxisTickLength, value, r.Width)
                p2 = m_transformToXY(r, 0, value, r.Width)
                If blnDraw Then _g.DrawLine(m_GridLineStyle, p1.X, p1.Y, p2.X, p2.Y)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes Y axis labels at the same heights m_DrawGridXYZ_YAxis uses, anchored on the x = 0, z
    ''' = r.Width edge. With blnAcum set, the text is an even step through the accumulated range.
    ''' Otherwise the text is the custom value itself, or an even step through the series range.
    ''' Resetting _g's transform after every label also clears any transform the caller had set.
    ''' </summary>
    Private Sub m_DrawGridXYZ_YAxis_Labels(ByVal blnDraw As Boolean, ByVal blnAcum As Boolean, ByVal r As RectangleF)
        Dim indexLabels As Integer
        Dim p1 As PointF
        Dim labelRect As RectangleF
        Dim sfHorizontal As StringFormat = New StringFormat()
        ' Right-side labels are left-aligned away from the axis; left-side labels are
        ' right-aligned so their text ends next to the axis.
        If m_blnYAxisRightSide Then
            sfHorizontal.Alignment = StringAlignment.Near
        Else
            sfHorizontal.Alignment = StringAlignment.Far
        End If
        sfHorizontal.LineAlignment = StringAlignment.Near
        If m_YAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
            If m_YAxisValues Is Nothing Then
                sfHorizontal.Dispose()
                Exit Sub
            Else
                indexLabels = UBound(m_YAxisValues)
            End If
        Else
            indexLabels = CInt(m_lngNumDividersY)
            If indexLabels = 0 Then indexLabels = 10
        End If
        Dim indexDividers As Integer
        Dim value As Double
        Dim brLabel As SolidBrush = New SolidBrush(m_YAxisColor)
        For indexDividers = 0 To indexLabels
            If m_YAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                value = m_YAxisStart + m_YAxisDirection * (m_YAxisValues(indexDividers) - m_dblSeriesMinY) * r.Height / m_dblSeriesRangeY
            Else
                value = m_YAxisStart + (m_YAxisDirection * indexDividers) * r.Height / indexLabels
            End If
            p1 = m_transformToXY(r, 0, value, r.Width)
            If m_blnYAxisRightSide Then
                ' The label box is m_sngYAxisWidth wide and 50 tall, starts 10 above the anchor
                ' and leaves a 5 px gap from the axis.
                labelRect = New RectangleF(p1.X + 5, p1.Y - 10, m_sngYAxisWidth, 50)
            Else
                labelRect = New RectangleF(p1.X - m_sngYAxisWidth - 5, p1.Y - 10, m_sngYAxisWidth, 50)
            End If
            If m_blnYAxisLabelsRotated Then
                ' Rotated labels use a frame moved to the box's left edge, 35 below its top, and
                ' turned 45° counterclockwise; the box is then redefined at that frame's origin.
                _g.TranslateTransform(labelRect.Left, labelRect.Top + 35)
                _g.RotateTransform(-45)
                labelRect = New RectangleF(0, 0, labelRect.Width, labelRect.Height)
            End If
            If blnDraw Then
                If blnAcum Then
                    _g.DrawString(((indexDividers * m_dblSeriesRangeYAcum) / indexLabels + m_dblSeriesMinYAcum).ToString(m_YAxisNumericFormat), m_YAxisValuesFont, brLabel, labelRect, sfHorizontal)
                Else
                    If m_YAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                        _g.DrawString(m_YAxisValues(indexDividers).ToString(m_YAxisNumericFormat), m_YAxisValuesFont, brLabel, labelRect, sfHorizontal)
                    Else
                        ' E.g. min 0, range 100 and 4 dividers give labels 0, 25, 50, 75 and 100.
                        _g.DrawString(((indexDividers * m_dblSeriesRangeY) / indexLabels + m_dblSeriesMinY).ToString(m_YAxisNumericFormat), m_YAxisValuesFont, brLabel, labelRect, sfHorizontal)
                    End If
                End If
            End If
            _g.ResetTransform()
        Next
        brLabel.Dispose()
        sfHorizontal.Dispose()
    End Sub

    ''' <summary>
    ''' Draws dividers and ticks for the Z axis. Its positions are passed to m_transformToXY as the
    ''' first model coordinate and span 0 to r.Width. In custom mode without m_ZAxisValues, the
    ''' upper bound is m_lngNumZ − 1. Each of those dividers sits at element 2 of the corresponding
    ''' series' first entry.
    ''' </summary>
    Private Sub m_DrawGridXYZ_ZAxis(ByVal blnDraw As Boolean, ByVal r As Rectangle)
        Dim indexLabels As Integer
        If m_ZAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
            If m_ZAxisValues Is Nothing Then
                indexLabels = m_lngNumZ - 1
            Else
                indexLabels = UBound(m_ZAxisValues)
            End If
        Else
            indexLabels = CInt(m_lngNumDividersZ)
            ' The fallback to 10 applies only to regular dividers.
            If indexLabels = 0 Then indexLabels = 10
        End If
        Dim indexDividers As Integer
        Dim p1, p2, p3 As PointF
        Dim value As Double
        For indexDividers = 0 To indexLabels
            If m_ZAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                If m_ZAxisValues Is Nothing Then
                    ' Same mapping as the Y axis: (value − min)/range·r.Width, scaled by direction
                    ' and offset by start.
                    value = m_ZAxisStart + m_ZAxisDirection * (m_arrSeries(indexDividers)(0)(2) - m_dblSeriesMinZ) * r.Width / m_dblSeriesRangeZ
                Else
                    value = m_ZAxisStart + m_ZAxisDirection * (m_ZAxisValues(indexDividers) - m_dblSeriesMinZ) * r.Width / m_dblSeriesRangeZ
                End If
            Else
                value = m_ZAxisStart + ((m_ZAxisDirection * indexDividers * r.Width) / indexLabels)
            End If
            p1 = m_transformToXY(CType(r, RectangleF), value, r.Height, r.Width)
            If m_blnShowDividersZ Then
                p3 = m_transformToXY(CType(r, RectangleF), value, 0, r.Width)
                p2 = p3
                ' The divider goes down from y = r.Height to y = 0 at depth r.Width, then forward
                ' along depth to z = 0.
                If blnDraw Then _g.DrawLine(m_GridLineStyle, p1, p3)
                p1 = m_transformToXY(CType(r, RectangleF), value, 0, 0)
                If blnDraw Then _g.DrawLine(m_GridLineStyle, p3, p1)
            End If
            p1 = m_transformToXY(CType(r, RectangleF), value, 0, 0)
            If m_ZAxisTickLength <> 0 Then
                p1 = m_transformToXY(CType(r, RectangleF), value, 0, 0)
                ' The tick extends from the z = 0 edge toward negative depth by m_ZAxisTickLength.
                p2 = m_transformToXY(CType(r, RectangleF), value, 0, -m_ZAxisTickLength)
                If blnDraw Then _g.DrawLine(m_GridLineStyle, p1.X, p1.Y, p2.X, p2.Y)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes Z axis labels at the front end (y = 0, z = 0) of each Z divider, rotated to follow
    ''' the on-screen direction of that divider's depth edge. Each label box is sized from the
    ''' formatted m_dblSeriesMaxZ plus 20 px, so all boxes share one width. With
    ''' m_ZAxisLabelsDockToChart set, the anchor comes from m_GetScreenPositionByZValue instead.
    ''' </summary>
    Private Sub m_DrawGridXYZ_ZAxis_Labels(ByVal blnDraw As Boolean, ByVal blnAcum As Boolean, ByVal r As Rectangle)
        Dim indexLabels As Integer
        Dim p1, p2, p3 As PointF
        Dim value As Double
        Dim sfHorizontal As StringFormat = New StringFormat()
        sfHorizontal.Alignment = StringAlignment.Near
        If m_ZAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
            If m_ZAxisValues Is Nothing Then
                indexLabels = m_lngNumZ - 1
            Else
                indexLabels = UBound(m_ZAxisValues)
            End If
        Else
            indexLabels = CInt(m_lngNumDividersZ)
            If indexLabels = 0 Then indexLabels = 10
        End If
        Dim indexDividers As Integer
        For indexDividers = 0 To indexLabels
            If m_ZAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                If m_ZAxisValues Is Nothing Then
                    value = m_ZAxisStart + m_ZAxisDirection * (m_arrSeries(indexDividers)(0)(2) - m_dblSeriesMinZ) * r.Width / m_dblSeriesRangeZ
                Else
                    value = m_ZAxisStart + m_ZAxisDirection * (m_ZAxisValues(indexDividers) - m_dblSeriesMinZ) * r.Width / m_dblSeriesRangeZ
                End If
            Else
                value = m_ZAxisStart + ((m_ZAxisDirection * indexDividers * r.Width) / indexLabels)
            End If
            p1 = m_transformToXY(CType(r, RectangleF), value, r.Height, r.Width)
            p1 = m_transformToXY(CType(r, RectangleF), value, 0, 0)
            If blnDraw Then
                p3 = m_transformToXY(CType(r, RectangleF), value, 0, r.Width)
                p2 = p3
                Dim lngWidth As Integer = CInt(_g.MeasureString(m_dblSeriesMaxZ.ToString(m_ZAxisNumericFormat), m_ZAxisValuesFont).Width)
                Dim lngHeight As Integer = CInt(_g.MeasureString(m_dblSeriesMaxZ.ToString(m_ZAxisNumericFormat), m_ZAxisValuesFont).Height)
                Dim dx As Double = p2.X - p1.X
                Dim dy As Double = p2.Y - p1.Y
                Dim distance As Double = Math.Sqrt(dx * dx + dy * dy)
                ' Adding π reverses the front-to-back edge vector, so the angle points outward
                ' past the front anchor.
                Dim radians As Double = Math.Atan2(dy, dx) + Math.PI
                Dim labelRect As RectangleF
                ' Text that would read upside down (angle between 90° and 270°) is turned half a
                ' turn and its box moved to the other side of the anchor. E.g. an edge running
                ' right (dx 100, dy 0) gives π, flips to 2π, and the box sits 10 px left of the
                ' anchor. An edge running left gives 2π with no flip, and the box starts 10 px
                ' right. Either way the label lies away from the edge.
                If radians > Math.PI / 2 And radians < 3 * Math.PI / 2 Then
                    radians = radians + Math.PI
                    labelRect = New RectangleF(CSng(-lngWidth - 10), CSng(-lngHeight / 2), CSng(lngWidth + 20), CSng(lngHeight))
                Else
                    labelRect = New RectangleF(10, CSng(-lngHeight / 2), CSng(lngWidth + 20), CSng(lngHeight))
                End If
                Dim value2 As Double
                If blnAcum Then
                    value2 = indexDividers * m_dblSeriesRangeZAcum / indexLabels + m_dblSeriesMinZAcum
                Else
                    If m_ZAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                        If m_ZAxisValues Is Nothing Then
                            ' Val converts the raw series entry to a number for display.
                            value2 = Val(m_arrSeries(indexDividers)(0)(2))
                        Else
                            value2 = m_ZAxisValues(indexDividers)
                        End If
                    Else
                        value2 = indexDividers * m_dblSeriesRangeZ / indexLabels + m_dblSeriesMinZ
                    End If
                End If
                ' The rotation comes first and the translation is appended after it, so the label
                ' turns about its anchor rather than the control's origin.
                _g.RotateTransform(CSng(radians * 180.0 / Math.PI))
                If m_ZAxisLabelsDockToChart Then
                    p1 = CType((m_GetScreenPositionByZValue(value2)), PointF)
                End If
                _g.TranslateTransform(p1.X, p1.Y, MatrixOrder.Append)
                Using brLabel As New SolidBrush(m_ZAxisColor)
                    _g.DrawString(value2.ToString(m_ZAxisNumericFormat), m_ZAxisValuesFont, brLabel, labelRect, sfHorizontal)
                End Using
            End If
            ' Reset per label, so each label starts from the identity transform.
            _g.ResetTransform()
        Next
        sfHorizontal.Dispose()
    End Sub

    ''' <summary>
    ''' Draws dividers and ticks for the X axis; its positions are passed as the third model
    ''' coordinate and span 0 to r.Width. In custom mode without m_XAxisValues, the upper bound is
    ''' m_lngNumX − 1.
    ''' </summary>
    Private Sub m_DrawGridXYZ_XAxis(ByVal blnDraw As Boolean, ByVal r As Rectangle)
        Dim indexLabels As Integer
        If m_XAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
            If m_XAxisValues Is Nothing Then
                indexLabels = CInt(m_lngNumX - 1)
            Else
                indexLabels = UBound(m_XAxisValues)
            End If
        Else
            indexLabels = CInt(m_lngNumDividersX)
            If indexLabels = 0 Then indexLabels = 10
        End If
        Dim indexDividers As Integer
        Dim p1, p2, p3 As PointF
        Dim value As Double
        For indexDividers = 0 To indexLabels
            If m_XAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                If m_XAxisValues Is Nothing Then
                    ' Without explicit values, each divider takes the X of the matching point of
                    ' series 0.
                    value = m_XAxisStart + m_XAxisDirection * (m_arrSeries(0)(indexDividers)(0) - m_dblSeriesMinX) * r.Width / m_dblSeriesRangeX
                Else
                    value = m_XAxisStart + m_XAxisDirection * (m_XAxisValues(indexDividers) - m_dblSeriesMinX) * r.Width / m_dblSeriesRangeX
                End If
            Else
                ' Regular spacing: e.g. 5 dividers over a width of 500 with direction 1 give steps
                ' of 100.
                value = m_XAxisStart + ((m_XAxisDirection * indexDividers * r.Width) / indexLabels)
            End If
            p1 = m_transformToXY(CType(r, RectangleF), r.Width, 0, value)
            p3 = p1
            If m_blnShowDividersX Then
                p2 = m_transformToXY(CType(r, RectangleF), r.Width, r.Height, value)
                ' The divider rises at x = r.Width from y = 0 to r.Height, then runs along y = 0
                ' from x = 0 to x = r.Width.
                If blnDraw Then _g.DrawLine(m_GridLineStyle, p1, p2)
                p2 = m_transformToXY(CType(r, RectangleF), 0, 0, value)
                If blnDraw Then _g.DrawLine(m_GridLineStyle, p2, p1)
            End If
            If m_XAxisTickLength <> 0 Then
                p1 = m_transformToXY(CType(r, RectangleF), 0, 0, value)
                ' The tick extends past x = 0 by m_XAxisTickLength model units along the y = 0
                ' edge.
                p2 = m_transformToXY(CType(r, RectangleF), -m_XAxisTickLength, 0, value)
                If blnDraw Then _g.DrawLine(m_GridLineStyle, p1.X, p1.Y, p2.X, p2.Y)
            End If
        Next
    End Sub
#End Region ' XYZ Axes

End Class
