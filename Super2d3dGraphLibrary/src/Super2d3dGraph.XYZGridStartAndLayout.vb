' Lays out and draws the frame of the 3D XYZ chart: walls, axis lines, axis titles and X-axis
' value labels, plus the dispatch that renders XYZ data and value captions. The grid routines take
' a blnDraw flag. With False they only measure, resetting the m_XYZ extents and passing title
' corners to m_checkBoundaries; with True they paint on the shared _g surface. Every 3D point goes
' through m_transformToXY with the chart rectangle r, whose width also serves as the depth extent.
' Text along an axis is placed by rotating _g to the axis angle, appending a translation to the
' anchor, drawing in that local frame, and then calling ResetTransform before the next item.
#Region " Imports "

Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Drawing.Text
Imports System.Drawing.Font
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.ComponentModel.Design
Imports System.Security.Permissions
Imports System.Collections

#End Region

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

#Region " Variables "

    ' Objetos generales

#End Region

    ''' <summary>
    ''' Draws one value label per X divider along the depth edge of the floor, each rotated to lie
    ''' parallel to the floor's width direction at that depth. intMax counts intervals, so the loop
    ''' emits intMax + 1 labels; with blnDraw False nothing is drawn and only the transform is reset
    ''' on each pass.
    ''' </summary>
    Private Sub m_DrawGridXYZ_XAxis_Labels(blnDraw As Boolean, blnAcum As Boolean, r As Rectangle)
        Dim intMax As Integer
        Dim ptEnd, ptStart As PointF
        Dim sf As New StringFormat
        sf.Alignment = StringAlignment.Near
        ' Custom intervals take label positions from explicit values: m_XAxisValues when supplied,
        ' otherwise the first coordinate of each point in the first series, so m_lngNumX - 1 is
        ' the last point index.
        If m_XAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
            If m_XAxisValues Is Nothing Then
                intMax = CInt(m_lngNumX - 1)
            Else
                intMax = UBound(m_XAxisValues, 1)
            End If
        Else
            intMax = CInt(m_lngNumDividersX)
            ' A divider count of zero falls back to 10 intervals, which also keeps the later
            ' divisions by intMax away from zero.
            If intMax = 0 Then
                intMax = 10
            End If
        End If

        Dim intHeight, intWidth, intIndex As Integer
        Dim dblPos, dblAngle, dblDX, dblDY, dblLength As Double
        Dim rectLabel As RectangleF
        Dim dblValue As Double
        For intIndex = 0 To intMax
            If m_XAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                If m_XAxisValues Is Nothing Then
                    ' Maps the data value linearly onto a depth of 0..r.Width, offset by
                    ' m_XAxisStart and signed by m_XAxisDirection. Example: min 0, range 50, width
                    ' 400 and value 25, with start 0 and direction 1, give dblPos 200.
                    dblPos = m_XAxisStart + m_XAxisDirection * (m_arrSeries(0)(intIndex)(0) - m_dblSeriesMinX) * r.Width / m_dblSeriesRangeX
                Else
                    dblPos = m_XAxisStart + m_XAxisDirection * (m_XAxisValues(intIndex) - m_dblSeriesMinX) * r.Width / m_dblSeriesRangeX
                End If
            Else
                ' Evenly spaced: with intMax 10 and r.Width 400, index 3 lands at depth 120 before
                ' start and direction are applied.
                dblPos = m_XAxisStart + m_XAxisDirection * intIndex * r.Width / intMax
            End If
            ' ptEnd is the far side of the floor at this depth and ptStart, reassigned below, is
            ' the near side; their difference gives the on-screen direction the label follows.
            ptStart = m_transformToXY(r, r.Width, 0, dblPos)
            ptEnd = ptStart
            ' Every label box is sized from the formatted maximum X value, so all labels share one
            ' width and height whatever their own text is.
            intWidth = CInt(_g.MeasureString(m_dblSeriesMaxX.ToString(m_XAxisNumericFormat), m_XAxisValuesFont).Width)
            intHeight = CInt(_g.MeasureString(m_dblSeriesMaxX.ToString(m_XAxisNumericFormat), m_XAxisValuesFont).Height)
            ptStart = m_transformToXY(r, 0, 0, dblPos)
            If blnDraw Then
                dblDX = ptEnd.X - ptStart.X
                dblDY = ptEnd.Y - ptStart.Y
                dblLength = Math.Sqrt(dblDX * dblDX + dblDY * dblDY)
                dblAngle = Math.Atan2(dblDY, dblDX)
                ' When the direction points leftwards, the angle is turned by 180 degrees so the
                ' text is not upside down, and the box moves to the other side of the anchor,
                ' starting 10 pixels after it instead of ending 10 pixels before it; in both cases
                ' the box is vertically centred on the anchor.
                If dblAngle < -Math.PI / 2 Or dblAngle > Math.PI / 2 Then
                    dblAngle += Math.PI
                    rectLabel = New RectangleF(10, (0 - intHeight) / 2, intWidth + 20, intHeight)
                Else
                    rectLabel = New RectangleF(0 - intWidth - 10, (0 - intHeight) / 2, intWidth + 20, intHeight)
                End If
                If blnAcum Then
                    ' The label value is interpolated across the accumulated range when blnAcum is
                    ' set, else across the series range. Example: min 0, range 100, intMax 10 and
                    ' index 3 give 30. Custom intervals show the raw value at that index.
                    dblValue = intIndex * m_dblSeriesRangeXAcum / intMax + m_dblSeriesMinXAcum
                ElseIf m_XAxisScaleMode = SCALEMODE.SCALEMODE_CUSTOM_INTERVALS Then
                    If m_XAxisValues Is Nothing Then
                        dblValue = Val(m_arrSeries(0)(intIndex)(0))
                    Else
                        dblValue = m_XAxisValues(intIndex)
                    End If
                Else
                    dblValue = intIndex * m_dblSeriesRangeX / intMax + m_dblSeriesMinX
                End If
                ' Rotation comes first and the translation is appended after it, so the text turns
                ' about its own origin and is then moved to the anchor; in the other order the
                ' label would swing around the screen origin.
                _g.RotateTransform(CSng(dblAngle * 180 / Math.PI))
                If m_XAxisLabelsDockToChart Then
                    ' With docking on, the anchor comes from m_GetScreenPositionByXValue for the
                    ' label value instead of from the floor edge; the rotation computed above
                    ' still applies.
                    ptStart = m_GetScreenPositionByXValue(dblValue)
                End If
                _g.TranslateTransform(ptStart.X, ptStart.Y, MatrixOrder.Append)
                Using brLabel As New SolidBrush(m_XAxisColor)
                    _g.DrawString(dblValue.ToString(m_XAxisNumericFormat), m_XAxisValuesFont, brLabel, rectLabel, sf)
                End Using
            End If
            ' Runs on every iteration, even when nothing is drawn, so no rotation carries into the
            ' next label or into later drawing.
            _g.ResetTransform()
        Next
    End Sub

    ''' <summary>
    ''' Builds the grid frame in a fixed order: floor, back wall and side wall; then the Y title and
    ''' axis; the Z line, title and axis; and last the X line, title and axis. With blnDraw False it
    ''' only measures and records extents, and with True it paints. Composite mode skips it
    ''' entirely.
    ''' </summary>
    Private Sub m_DrawGridXYZ_Start(r As Rectangle, blnAcum As Boolean, blnDraw As Boolean)
        If m_blnCompositeMode Then
            Exit Sub
        End If
        Dim ptAxisStart, ptAxisEnd As PointF
        Dim clrBand As Color
        Dim intXLabelWidth, intZLabelWidth As Integer
        Dim intWidth As Integer = 0
        Dim sngWidth As Single
        Dim pt1, pt2 As PointF
        Dim pts() As PointF
        Dim dblBandStart, dblBandEnd As Double
        Dim rectTitle As RectangleF
        Dim sf As New StringFormat
        pts = New PointF(3) {}

        ' The measuring pass clears the recorded extents, with minima set high and maxima at zero,
        ' and turns off m_XYZ_applyScale before transforming the box corners below. The returned
        ' points are discarded, so these calls matter only for what m_transformToXY records in
        ' that state. The drawing pass turns scaling back on.
        If Not blnDraw Then
            m_XYZ_applyScale = False
            m_XYZ_minX = 99990
            m_XYZ_minY = 99990
            m_XYZ_maxX = 0
            m_XYZ_maxY = 0
            m_transformToXY(r, 0, 0, 0)
            m_transformToXY(r, r.Width, 0, 0)
            m_transformToXY(r, r.Width, 0, r.Width)
            m_transformToXY(r, 0, 0, r.Width)
            m_transformToXY(r, r.Width, r.Height, r.Width)
            m_transformToXY(r, 0, r.Height, r.Width)
            m_transformToXY(r, r.Width, r.Height, 0)
        Else
            m_XYZ_applyScale = True
        End If

        Dim ptsBand() As PointF
        Dim dblYAngle, dblYDX, dblYDY, dblYLength As Double
        Dim intYTitleHeight As Integer
        Dim dblZAngle, dblZDX, dblZDY, dblZLength As Double
        Dim intZTitleHeight As Integer
        Dim sngZOffset As Single
        Dim dblXAngle, dblXDX, dblXDY, dblXLength As Double
        Dim intXTitleHeight As Integer
        Dim sngXOffset As Single

        If blnDraw Then
            ' Floor: the y = 0 plane spanning width and depth. It is filled only with the solid
            ' background style, and its outline is drawn unless walls are turned off.
            pts(0) = m_transformToXY(r, 0, 0, 0)
            pts(1) = m_transformToXY(r, r.Width, 0, 0)
            pts(2) = m_transformToXY(r, r.Width, 0, r.Width)
            pts(3) = m_transformToXY(r, 0, 0, r.Width)
            Select Case m_WallsBackStyle
                Case STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID
                    _g.FillPolygon(New SolidBrush(m_WallsBackColorPrincipal), pts)
            End Select
            If m_WallsStyle <> STYLEWALLS.STYLEWALLS_NOWALLS Then
                _g.DrawPolygon(m_GridLineStyle, pts)
            End If
        End If

        If blnDraw Then
            ' Back wall: the plane at depth r.Width, rising from the floor to r.Height.
            pts(0) = m_transformToXY(r, 0, 0, r.Width)
            pts(1) = m_transformToXY(r, r.Width, 0, r.Width)
            pts(2) = m_transformToXY(r, r.Width, r.Height, r.Width)
            pts(3) = m_transformToXY(r, 0, r.Height, r.Width)
            Select Case m_WallsBackStyle
                Case STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID
                    _g.FillPolygon(New SolidBrush(m_WallsBackColorPrincipal), pts)
            End Select
            If m_WallsStyle <> STYLEWALLS.STYLEWALLS_NOWALLS Then
                _g.DrawPolygon(m_GridLineStyle, pts)
            End If
        End If

        If blnDraw Then
            ' Side wall at x = r.Width, which supports horizontal bands as well as a solid fill.
            pts(0) = m_transformToXY(r, r.Width, 0, 0)
            pts(1) = m_transformToXY(r, r.Width, 0, r.Width)
            pts(2) = m_transformToXY(r, r.Width, r.Height, r.Width)
            pts(3) = m_transformToXY(r, r.Width, r.Height, 0)
            Select Case m_WallsBackStyle
                Case STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_SOLID
                    _g.FillPolygon(New SolidBrush(m_WallsBackColorPrincipal), pts)
                Case STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_BANDS
                    ptsBand = New PointF(3) {}
                    ' One band per Y divider, alternating the principal colour (even index) and
                    ' the secondary colour. Example: 4 dividers and r.Height 200 give band 1 from
                    ' 50 to 100 in the secondary colour.
                    For intWidth = 0 To CInt(m_lngNumDividersY - 1)
                        If intWidth Mod 2 = 0 Then
                            clrBand = m_WallsBackColorPrincipal
                        Else
                            clrBand = m_WallsBackColorSecondary
                        End If
                        dblBandStart = intWidth * r.Height / m_lngNumDividersY
                        dblBandEnd = (intWidth + 1) * r.Height / m_lngNumDividersY
                        ptsBand(0) = m_transformToXY(r, r.Width, dblBandStart, 0)
                        ptsBand(1) = m_transformToXY(r, r.Width, dblBandEnd, 0)
                        ptsBand(2) = m_transformToXY(r, r.Width, dblBandEnd, r.Width)
                        ptsBand(3) = m_transformToXY(r, r.Width, dblBandStart, r.Width)
                        _g.FillPolygon(New SolidBrush(clrBand), ptsBand)
                    Next
            End Select
            ' pts still holds the side-wall outline, so the border encloses all the bands.
            If m_WallsStyle <> STYLEWALLS.STYLEWALLS_NOWALLS Then
                _g.DrawPolygon(m_GridLineStyle, pts)
            End If
        End If

        ' The Y label width is the wider of the formatted minimum and maximum, plus 10 pixels, and
        ' the title uses it as its gap from the axis. m_sngYAxisWidth is a field, so the value
        ' outlives this call.
        m_sngYAxisWidth = _g.MeasureString(m_dblSeriesMaxY.ToString(m_YAxisNumericFormat), m_YAxisValuesFont).Width + 10
        sngWidth = _g.MeasureString(m_dblSeriesMinY.ToString(m_YAxisNumericFormat), m_YAxisValuesFont).Width + 10
        If sngWidth > m_sngYAxisWidth Then
            m_sngYAxisWidth = sngWidth
        End If
        pt1 = m_transformToXY(r, 0, 0, r.Width)
        pt2 = m_transformToXY(r, r.Width, 0, r.Width)
        ' When the floor edge under the back wall runs right to left on screen, the view is turned
        ' and the Y title is placed on the right-hand side.
        m_blnYAxisRightSide = pt2.X < pt1.X

        If m_YAxisTitle <> "" Then
            intYTitleHeight = CInt(_g.MeasureString(m_YAxisTitle, m_YAxisTitleFont).Height)
            ' The Y title follows the vertical edge at x = 0 on the back wall, and the rotation
            ' aligns the text with that edge.
            pt1 = m_transformToXY(r, 0, 0, r.Width)
            pt2 = m_transformToXY(r, 0, r.Height, r.Width)
            dblYDX = pt2.X - pt1.X
            dblYDY = pt2.Y - pt1.Y
            dblYLength = Math.Sqrt(dblYDX * dblYDX + dblYDY * dblYDY)
            dblYAngle = Math.Atan2(dblYDY, dblYDX)
            If m_blnYAxisRightSide Then
                _g.RotateTransform(CSng(dblYAngle * 180 / Math.PI))
                _g.TranslateTransform(pt1.X, pt1.Y, MatrixOrder.Append)
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                ' On the right side the title box sits below the local axis line, pushed out by
                ' the label width. The measuring pass instead registers points beyond the edge by
                ' title height plus label width.
                rectTitle = New RectangleF(0, m_sngYAxisWidth, CSng(dblYLength), intYTitleHeight)
                If blnDraw Then
                    _g.DrawString(m_YAxisTitle, m_YAxisTitleFont, New SolidBrush(m_YAxisColor), rectTitle, sf)
                Else
                    m_checkBoundaries(pt2.X + intYTitleHeight + m_sngYAxisWidth, pt1.Y)
                    m_checkBoundaries(pt1.X, pt1.Y - intYTitleHeight - m_sngYAxisWidth)
                    m_checkBoundaries(pt1.X, pt2.Y + intYTitleHeight + m_sngYAxisWidth)
                End If
                _g.ResetTransform()
            Else
                _g.RotateTransform(CSng(dblYAngle * 180 / Math.PI))
                _g.TranslateTransform(pt1.X, pt1.Y, MatrixOrder.Append)
                sf.Alignment = StringAlignment.Center
                sf.LineAlignment = StringAlignment.Center
                ' On the left the box sits above the line at a negative offset, which keeps the
                ' title clear of the labels on that side.
                rectTitle = New RectangleF(0, (0 - intYTitleHeight) - m_sngYAxisWidth, CSng(dblYLength), intYTitleHeight)
                If blnDraw Then
                    _g.DrawString(m_YAxisTitle, m_YAxisTitleFont, New SolidBrush(m_YAxisColor), rectTitle, sf)
                Else
                    m_checkBoundaries(pt1.X - intYTitleHeight - m_sngYAxisWidth, pt1.Y)
                    m_checkBoundaries(pt1.X, pt1.Y - intYTitleHeight - m_sngYAxisWidth)
                    m_checkBoundaries(pt1.X, pt2.Y + intYTitleHeight + m_sngYAxisWidth)
                End If
                _g.ResetTransform()
            End If
        End If

        If m_blnYAxis Then
            m_DrawGridXYZ_YAxis(blnDraw, r)
        End If

        If blnDraw Then
            pt1 = m_transformToXY(r, 0, 0, 0)
            pt2 = m_transformToXY(r, r.Width, 0, 0)
            If m_blnZAxis Then
                _g.DrawLine(m_GridLineStyle, pt1.X, pt1.Y, pt2.X, pt2.Y)
            End If
        End If

        ' The Z label width, picked the same way as the Y one, sets how far the Z title is pushed
        ' from its axis.
        intZLabelWidth = CInt(_g.MeasureString(m_dblSeriesMaxZ.ToString(m_ZAxisNumericFormat), m_ZAxisValuesFont).Width + 10)
        intWidth = CInt(_g.MeasureString(m_dblSeriesMinZ.ToString(m_ZAxisNumericFormat), m_ZAxisValuesFont).Width + 10)
        If intWidth > intZLabelWidth Then
            intZLabelWidth = intWidth
        End If

        If m_ZAxisTitle <> "" Then
            intZTitleHeight = CInt(_g.MeasureString(m_ZAxisTitle, m_ZAxisTitleFont).Height)
            ' This Z title follows the front floor edge from (0,0,0) to (r.Width,0,0).
            pt1 = m_transformToXY(r, 0, 0, 0)
            pt2 = m_transformToXY(r, r.Width, 0, 0)
            dblZDX = pt2.X - pt1.X
            dblZDY = pt2.Y - pt1.Y
            dblZLength = Math.Sqrt(dblZDX * dblZDX + dblZDY * dblZDY)
            dblZAngle = Math.Atan2(dblZDY, dblZDX)
            ' And binds tighter than Or, so this reads as angle > π/2 or (angle < -π/2 and angle >
            ' -π), a leftward edge. Such text is turned 180 degrees and anchored at the far end
            ' pt2, and the offset is negated so the title stays on the same physical side of the
            ' axis.
            If dblZAngle > Math.PI / 2 Or dblZAngle < -Math.PI / 2 And dblZAngle > -Math.PI Then
                dblZAngle -= Math.PI
                sngZOffset = 0 - intZLabelWidth
                _g.RotateTransform(CSng(dblZAngle * 180 / Math.PI))
                _g.TranslateTransform(pt2.X, pt2.Y, MatrixOrder.Append)
            Else
                sngZOffset = intZLabelWidth
                _g.RotateTransform(CSng(dblZAngle * 180 / Math.PI))
                _g.TranslateTransform(pt1.X, pt1.Y, MatrixOrder.Append)
            End If
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            rectTitle = New RectangleF(0, sngZOffset, CSng(dblZLength), intZTitleHeight)
            If blnDraw Then
                _g.DrawString(m_ZAxisTitle, m_ZAxisTitleFont, New SolidBrush(m_ZAxisColor), rectTitle, sf)
            Else
                ' In the measuring pass, both ends of the edge register a point above them by
                ' title height plus label width.
                m_checkBoundaries(pt1.X, pt1.Y - intZTitleHeight - intZLabelWidth)
                m_checkBoundaries(pt2.X, pt2.Y - intZTitleHeight - intZLabelWidth)
            End If
            _g.ResetTransform()
        End If

        If m_blnZAxis Then
            m_DrawGridXYZ_ZAxis(blnDraw, r)
        End If

        If blnDraw Then
            ' The X axis line runs along the left floor edge from (0,0,0) to (0,0,r.Width).
            pt1 = m_transformToXY(r, 0, 0, 0)
            pt2 = m_transformToXY(r, 0, 0, r.Width)
            If m_blnXAxis Then
                _g.DrawLine(m_GridLineStyle, pt1.X, pt1.Y, pt2.X, pt2.Y)
            End If
            ptAxisStart = pt1
            ptAxisEnd = pt2
        End If

        ' The X label width, picked as for Y and Z, offsets the X title from its axis.
        intXLabelWidth = CInt(_g.MeasureString(m_dblSeriesMaxX.ToString(m_XAxisNumericFormat), m_XAxisValuesFont).Width + 10)
        intWidth = CInt(_g.MeasureString(m_dblSeriesMinX.ToString(m_XAxisNumericFormat), m_XAxisValuesFont).Width + 10)
        If intWidth > intXLabelWidth Then
            intXLabelWidth = intWidth
        End If

        If m_XAxisTitle <> "" Then
            intXTitleHeight = CInt(_g.MeasureString(m_XAxisTitle, m_XAxisTitleFont).Height)
            dblXDX = pt2.X - pt1.X
            dblXDY = pt2.Y - pt1.Y
            dblXLength = Math.Sqrt(dblXDX * dblXDX + dblXDY * dblXDY)
            ' Adding π puts the angle between 0 and 2π. Angles between π/2 and the literal bound
            ' are turned back by π and anchored at pt2, with the offset negated, so the text reads
            ' the right way up.
            dblXAngle = Math.Atan2(dblXDY, dblXDX) + Math.PI
            If dblXAngle > Math.PI / 2 And dblXAngle < 4.71238898038469 Then
                dblXAngle -= Math.PI
                sngXOffset = 0 - intXLabelWidth
                _g.RotateTransform(CSng(dblXAngle * 180 / Math.PI))
                _g.TranslateTransform(pt2.X, pt2.Y, MatrixOrder.Append)
            Else
                sngXOffset = intXLabelWidth
                _g.RotateTransform(CSng(dblXAngle * 180 / Math.PI))
                _g.TranslateTransform(pt1.X, pt1.Y, MatrixOrder.Append)
            End If
            sf.Alignment = StringAlignment.Center
            sf.LineAlignment = StringAlignment.Center
            ' The box spans from -length to 0, so the text sits behind the anchor along the
            ' rotated axis. An edge with no horizontal extent gets no title, and the measuring
            ' pass registers no boundary for this title.
            If dblXDX <> 0 Then
                rectTitle = New RectangleF(CSng(-dblXLength), sngXOffset, CSng(dblXLength), intXTitleHeight)
                If blnDraw Then
                    _g.DrawString(m_XAxisTitle, m_XAxisTitleFont, New SolidBrush(m_XAxisColor), rectTitle, sf)
                End If
            End If
            _g.ResetTransform()
        End If

        If m_blnXAxis Then
            m_DrawGridXYZ_XAxis(blnDraw, r)
        End If
    End Sub

    ''' <summary>
    ''' Draws the top and right faces of a slanted box, each as a closed figure of three lines built
    ''' from the slant offsets. The visible style adds a translucent blue fill under the black
    ''' outline. The shared gp path is reset between faces so the second figure does not include the
    ''' first.
    ''' </summary>
    Private Sub m_DrawGrid3d_Box(r As Rectangle)
        If m_WallsStyle <> STYLEWALLS.STYLEWALLS_NOWALLS Then
            gp = New System.Drawing.Drawing2D.GraphicsPath
            gp.StartFigure()
            gp.AddLine(r.Left, r.Top + m_sngSlantY, r.Left + m_sngSlantX, r.Top)
            gp.AddLine(r.Left + m_sngSlantX, r.Top, r.Right, r.Top)
            gp.AddLine(r.Right, r.Top, r.Right - m_sngSlantX, r.Top + m_sngSlantY)
            gp.CloseFigure()
            If m_WallsStyle = STYLEWALLS.STYLEWALLS_VISIBLE Then
                _g.FillPath(New SolidBrush(Color.FromArgb(64, 148, 232, 255)), gp)
            End If
            _g.DrawPath(m_penBlack, gp)
            gp.Reset()
            gp.StartFigure()
            gp.AddLine(r.Right - m_sngSlantX, r.Top + m_sngSlantY, r.Right, r.Top)
            gp.AddLine(r.Right, r.Top, r.Right, r.Bottom - m_sngSlantY)
            gp.AddLine(r.Right, r.Bottom - m_sngSlantY, r.Right - m_sngSlantX, r.Bottom)
            gp.CloseFigure()
            If m_WallsStyle = STYLEWALLS.STYLEWALLS_VISIBLE Then
                _g.FillPath(New SolidBrush(Color.FromArgb(64, 88, 152, 255)), gp)
            End If
            _g.DrawPath(m_penBlack, gp)
        End If
    End Sub

    ''' <summary>
    ''' Draws each series' linear regression line mapped into r. The centre terms cancel, leaving x
    ''' = r.Left + (x1 - minX) / rangeX * r.Width and y = r.Bottom - (y1 - minY) / rangeY *
    ''' r.Height. Example: left 10, width 200, min 0, range 10 and x1 of 5 give 110. It returns at
    ''' once when there are no points.
    ''' </summary>
    Private Sub m_DrawCalculationAverage2D(r As Rectangle)
        Dim intCount As Integer = 0
        If m_lngNumX = 0 Then
            Exit Sub
        End If
        Dim dblCenterX As Double = r.Left + m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width
        Dim dblCenterY As Double = r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height
        Dim dblX1, dblX2, dblY1, dblY2 As Double
        Dim serie As ArrayList
        Dim tl As Trendline
        For Each serie In Series
            tl = Statistics.CalculateLinearRegression2D(serie)
            dblX1 = (tl.x1 - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width + dblCenterX
            dblY1 = dblCenterY - ((tl.y1 - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
            dblX2 = (tl.x2 - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width + dblCenterX
            dblY2 = dblCenterY - ((tl.y2 - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
            _g.DrawLine(CalculationLineStyle, CSng(dblX1), CSng(dblY1), CSng(dblX2), CSng(dblY2))
            intCount += 1
        Next
    End Sub

    ''' <summary>
    ''' Renders the XYZ chart body in r in a fixed order: a fresh caption renderer, then the
    ''' optional background image, then the plot for the current style, and last the value captions,
    ''' which therefore lie on top of the data. r is also kept in m_rectChart.
    ''' </summary>
    Friend Sub m_RefreshGraphXYZ(ByRef r As Rectangle)
        m_vcc = New ValueCaptionRenderer(_g, False, m_dblShowValuesMin, m_dblShowValuesMax)
        m_rectChart = r
        Dim cm As ColorMatrix
        Dim ia As ImageAttributes
        Dim matrix()() As Single
        Dim captionLocation As STYLECAPTIONLOCATION

        If m_arrSeries IsNot Nothing Then
            If m_GridBackgroundImage IsNot Nothing Then
                ' Transparency scales only the alpha channel, through the fourth diagonal entry,
                ' so 25 gives alpha × 0.25. At zero or below, the image is drawn unchanged,
                ' stretched to r.
                If m_GridBackgroundImageTransparency > 0 Then
                    matrix = New Single()() { _
                        New Single() {1, 0, 0, 0, 0}, _
                        New Single() {0, 1, 0, 0, 0}, _
                        New Single() {0, 0, 1, 0, 0}, _
                        New Single() {0, 0, 0, CSng(m_GridBackgroundImageTransparency / 100), 0}, _
                        New Single() {0, 0, 0, 0, 1}}
                    cm = New ColorMatrix(matrix)
                    ia = New ImageAttributes
                    ia.SetColorMatrix(cm, ColorMatrixFlag.Default, ColorAdjustType.Bitmap)
                    _g.g.DrawImage(m_GridBackgroundImage, r, 0, 0, m_GridBackgroundImage.Width, m_GridBackgroundImage.Height, GraphicsUnit.Pixel, ia)
                Else
                    _g.g.DrawImage(m_GridBackgroundImage, r)
                End If
            End If

            ' Styles not listed here draw no data, though the background image and the captions
            ' still appear.
            Select Case m_lngStyle
                Case STYLE2D3D.STYLE3D_XYZ_SCATTER
                    m_DrawXYZScatter(r)
                Case STYLE2D3D.STYLE3D_XYZ_LINE
                    m_DrawXYZLines(r)
                Case STYLE2D3D.STYLE3D_XYZ_MESH
                    m_DrawXYZMesh(r)
                Case STYLE2D3D.STYLE3D_XYZ_SURFACE
                    m_DrawXYZSurfaceQuads(r)
                Case STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE
                    m_DrawXYZSurfaceTriangle(r)
            End Select
        End If

        If m_blnShowValues Then
            captionLocation = m_ValuesLocationStyle
            ' The first argument is True unless the style is one of the listed 2D or 3D line,
            ' point or spline styles, so it is True for every XYZ style dispatched above.
            m_vcc.Render(Not (m_lngStyle = STYLE2D3D.STYLE2D_LINE) And Not (m_lngStyle = STYLE2D3D.STYLE2D_POINT) And Not (m_lngStyle = STYLE2D3D.STYLE2D_SPLINE) And Not (m_lngStyle = STYLE2D3D.STYLE3D_LINE) And Not (m_lngStyle = STYLE2D3D.STYLE3D_SPLINE) And Not (m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_AREA) And Not (m_lngStyle = STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA), r, m_ItemsSelected, Me)
        End If
    End Sub

    Private Sub m_DrawXYZScatter(r As Rectangle)
        ' Calls the shared routine twice, with the flag False and then True, the same order used
        ' for lines and mesh below; nothing happens when there are no points.
        If m_lngNumX = 0 Then
            Exit Sub
        End If
        m_DrawOrNotXYZScatter(r, False)
        m_DrawOrNotXYZScatter(r, True)
    End Sub

    Private Sub m_DrawXYZMesh(r As Rectangle)
        If m_lngNumX = 0 Then
            Exit Sub
        End If
        m_DrawOrNotXYZMesh(r, False)
        m_DrawOrNotXYZMesh(r, True)
    End Sub

    Private Sub m_DrawXYZLines(r As Rectangle)
        If m_lngNumX = 0 Then
            Exit Sub
        End If
        m_DrawOrNotXYZLines(r, False)
        m_DrawOrNotXYZLines(r, True)
    End Sub

End Class
