' Draws the bar-style chart bodies of this control onto the shared graphics object _g inside a
' plot rectangle r. One method draws a horizontal bar chart with its own background grid, value
' labels and category labels; three vertical variants draw bars as rounded rectangles, as flat
' rectangles with cylinder shading, or as stretched series pictures. Every method splits r into
' m_lngNumX equal category slots, gives each of the k+1 series a bar of 75% of a slot divided by
' the series count, and places a category's series side by side after a 1/8 slot margin. Bar
' lengths are scaled from m_dblSeriesMinY, m_dblSeriesRangeY and m_dblSeriesMiddleY, which must be
' set along with m_arrSeries before a call. In the three methods with shadows, a shadow pass over
' all series runs before the fill pass so that bars paint over their shadows; value captions are
' queued on m_vcc rather than drawn here.
Imports System
Imports System.Drawing
Imports System.Collections
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Partial Public Class Super2D3dGraph
    Inherits System.Windows.Forms.UserControl

#Region "Declarations"

#End Region

#Region "Draw"

#Region "HorizontalBarGraph"
    ''' <summary>
    ''' Categories are stacked top to bottom and bars grow left or right from a vertical baseline;
    ''' the value axis runs along the bottom of r and the category labels sit to its left.
    ''' </summary>
    Private Sub m_DrawHorizontalBarGraph(ByVal r As Rectangle)
        Dim clr2, clrShadowPR, clrShadowPA, clrLevel, clrAliasLine As Color
        Dim lngBarThickness, lngBarThicknessWithMargin As Long
        Dim zz As IEnumerator
        Dim lngX1 As Long
        Dim i As Long
        Dim j As Long
        Dim k As Long
        Dim penDash As Pen
        Dim lngY, lngOriginY As Long
        Dim rect As Rectangle
        Dim fltAxisY As Single
        Dim sf As New StringFormat
        Dim rectLegend As RectangleF
        ' With zero categories the slot height would be a division by zero, so nothing is drawn.
        If m_lngNumX = 0 Then Exit Sub

        k = UBound(m_arrSeries)
        ' Each category gets an equal share of r.Height; e.g. a height of 400 with 4 categories
        ' gives 100 px slots.
        lngBarThicknessWithMargin = CLng(r.Height / m_lngNumX)
        ' The series share 75% of the slot, e.g. 100 * 0.75 / 2 = 37.5 for 2 series, which CLng
        ' rounds to 38; the remaining quarter is left as 1/8 margins above and below each group.
        lngBarThickness = CLng(lngBarThicknessWithMargin * (0.75 / (k + 1)))

        ' Despite the name this is an x coordinate: the baseline sits m_dblSeriesMiddleY /
        ' m_dblSeriesRangeY of the way across r, e.g. 25/100 of a 400 px width puts it at r.Left +
        ' 100.
        lngOriginY = CLng(r.Left + m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width)

        ' Rotated value labels are right-aligned so their end lands on the rotated anchor;
        ' unrotated ones are centered under their divider.
        If m_blnYAxisLabelsRotated Then
            sf.Alignment = StringAlignment.Far
        Else
            sf.Alignment = StringAlignment.Center
        End If

        ' One dotted pen serves both grid directions; its color is switched to the X axis color
        ' before the category dividers are drawn.
        penDash = New Pen(m_YAxisColor)
        penDash.DashStyle = Drawing2D.DashStyle.Dot

        'Horizontal axis
        If m_lngNumDividersY > 0 Then
            ' The loop runs to m_lngNumDividersY inclusive so that both the left and right edges
            ' of r get a line and a label; e.g. 4 dividers give 5 lines, at 0, 1/4, 1/2, 3/4 and
            ' all of the width.
            For i = 0 To m_lngNumDividersY
                lngX1 = CLng(r.Left + (i * r.Width) / m_lngNumDividersY)

                'Draw background shade grid
                If m_WallsBackStyle <> STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_TRANSPARENT And i < m_lngNumDividersY Then
                    If i Mod 2 = 0 Then clr2 = m_WallsBackColorPrincipal Else clr2 = m_WallsBackColorSecondary

                    ' Bands style fills full-height vertical strips that alternate between the two
                    ' wall colors by divider index.
                    If m_WallsBackStyle = STYLEWALLBACKGROUND.STYLEWALLBACKGROUND_BANDS Then
                        _g.FillRectangle(New SolidBrush(clr2), Rectangle.FromLTRB(lngX1, r.Top, CLng(r.Left + ((i + 1) * r.Width) / m_lngNumDividersY), r.Bottom))
                    Else

                        ' Otherwise each strip is cut into one cell per category to form a
                        ' checkerboard; cells are shifted up by 1/8 of a slot so they line up with
                        ' the bar groups rather than with the slot edges.
                        For j = 0 To m_lngNumX - 1
                            'Draw background shade grid
                            lngY = CLng(r.Top + j * lngBarThicknessWithMargin) - (lngBarThicknessWithMargin * 0.125)
                            _g.FillRectangle(New SolidBrush(clr2), Rectangle.FromLTRB(lngX1, lngY, CLng(r.Left + ((i + 1) * r.Width) / m_lngNumDividersY), CLng(r.Top + (j + 1) * lngBarThicknessWithMargin) - (lngBarThicknessWithMargin * 0.125)))

                            ' Sets the color for the next cell: starting from the strip's parity
                            ' color it flips after every cell, and because the test uses j + i,
                            ' neighbouring strips start on opposite colors.
                            If (j + i) Mod 2 = 0 Then clr2 = m_WallsBackColorSecondary Else clr2 = m_WallsBackColorPrincipal
                        Next


                    End If
                End If

                'Draw divider line
                _g.DrawLine(penDash, lngX1, r.Top, lngX1, r.Bottom + 2)

                'Draw valueX
                fltAxisY = CSng(i * m_dblSeriesRangeY / m_lngNumDividersY + m_dblSeriesMinY)

                If m_blnYAxisLabelsRotated Then
                    Dim sizeStr As SizeF = _g.MeasureString(fltAxisY.ToString(m_YAxisNumericFormat), m_YAxisValuesFont)
                    ' The box is moved left and down by its width divided by 1.4142, the square
                    ' root of 2, which is the horizontal and vertical extent of a text line at 45
                    ' degrees.
                    rectLegend = New RectangleF(CSng(lngX1 - (sizeStr.Width / 1.4142)), CSng(r.Bottom + 10 + (sizeStr.Width / 1.4142)), sizeStr.Width, sizeStr.Height)
                    _g.TranslateTransform(rectLegend.Left, rectLegend.Top)
                    ' The origin is moved to the box corner and turned -45 degrees, so the
                    ' right-aligned text rises to the right and ends near the foot of the divider;
                    ' the box is then redrawn at the new origin.
                    _g.RotateTransform(-45)
                    rectLegend = New RectangleF(0, 0, rectLegend.Width, rectLegend.Height)
                Else
                    ' An unrotated label gets a box one divider interval wide, centered on the
                    ' divider and 10 px below r.
                    rectLegend = New RectangleF(CSng(lngX1 - ((r.Width / m_lngNumDividersY) / 2)), CSng(r.Bottom + 10), CSng(r.Width / m_lngNumDividersY), 20)
                End If
                _g.DrawString(fltAxisY.ToString(m_YAxisNumericFormat), m_YAxisValuesFont, New SolidBrush(m_YAxisColor), rectLegend, sf)
                ' Clears the translation and rotation so the next label, and all later drawing,
                ' starts from an identity transform.
                _g.ResetTransform()
            Next
        End If

        sf.Alignment = StringAlignment.Center

        ' Category dividers are dotted horizontal lines on the interior slot boundaries only, from
        ' 1 to m_lngNumX - 1.
        If m_blnShowDividerX Then
            penDash.Color = m_XAxisColor
            For i = 1 To m_lngNumX - 1
                lngY = CLng(r.Top + i * lngBarThicknessWithMargin)
                _g.DrawLine(penDash, r.Left, lngY, r.Right, lngY)
            Next

        End If

        'X Axis titles
        If m_blnXAxis Then
            ' NoClip lets label text spill outside its layout box instead of being cut off.
            sf.FormatFlags = StringFormatFlags.NoClip

            ' There are three layouts for category labels; each loop stops at the shorter of the
            ' label array and the category count, so missing or extra labels are tolerated.
            If m_blnXAxisLabelsRotated90 Then
                Dim lngTextWidth, lngTextHeight As Integer
                sf.Alignment = StringAlignment.Far
                For i = 0 To Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                    lngTextWidth = CInt(_g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Width + 10)
                    lngTextHeight = CInt(_g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Height)
                    ' The box is the text width plus 10 px wide, its right edge sits 10 px left of
                    ' r, and it is vertically centered in the category slot.
                    rectLegend = New RectangleF(r.Left - lngTextWidth - 10, CSng(r.Top + i * lngBarThicknessWithMargin + lngBarThicknessWithMargin / 2 - lngTextHeight / 2), lngTextWidth, lngTextHeight)
                    _g.DrawString(m_arrItemsLegend(i), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rectLegend, sf)
                Next
            ElseIf m_blnXAxisLabelsRotated Then
                Dim lngTextWidth, lngTextHeight As Integer
                sf.Alignment = StringAlignment.Far
                For i = 0 To Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                    lngTextWidth = CInt(_g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Width + 10)
                    ' The rotated label's box width is capped at m_intXAxisHeight.
                    lngTextWidth = Math.Min(m_intXAxisHeight, lngTextWidth)
                    lngTextHeight = CInt(_g.MeasureString(m_arrItemsLegend(i), m_XAxisValuesFont).Height)
                    rectLegend = New RectangleF(CSng(r.Left - (lngTextWidth / 1.4142)), CSng(r.Top + i * lngBarThicknessWithMargin + lngBarThicknessWithMargin / 2 - (lngTextWidth / 1.4142)), lngTextWidth, lngTextHeight)
                    _g.RotateTransform(45)
                    ' The rotation is applied first and the translation is appended after it, so
                    ' the label turns 45 degrees about its own corner and is then moved into
                    ' place; a prepended translation would have its offset rotated as well.
                    _g.TranslateTransform(rectLegend.Left, rectLegend.Top, Drawing2D.MatrixOrder.Append)
                    rectLegend = New RectangleF(0, 0, rectLegend.Width, rectLegend.Height)
                    _g.DrawString(m_arrItemsLegend(i), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rectLegend, sf)
                    _g.ResetTransform()
                Next
            Else
                sf.Alignment = StringAlignment.Center

                For i = 0 To Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                    rectLegend = New RectangleF(r.Left - 10, CSng(r.Top + i * lngBarThicknessWithMargin - lngBarThicknessWithMargin * 0.125), lngBarThicknessWithMargin, 250)
                    ' In the default layout the text is turned 90 degrees, so the slot-wide box
                    ' runs downward along the category slot and its 250 px depth extends to the
                    ' left of the anchor 10 px left of r.
                    _g.RotateTransform(90)
                    _g.TranslateTransform(rectLegend.Left, rectLegend.Top, Drawing2D.MatrixOrder.Append)
                    rectLegend = New RectangleF(0, 0, rectLegend.Width, rectLegend.Height)
                    _g.DrawString(m_arrItemsLegend(i), m_XAxisValuesFont, New SolidBrush(m_XAxisColor), rectLegend, sf)
                    _g.ResetTransform()
                Next

            End If

        End If

        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap


        ' The shadow pass covers every series before any bar is filled, so the fill pass paints
        ' every bar over all the shadows.
        If m_blnShadow Then


            For i = 0 To k
                ' Each series starts at the 1/8 margin plus one bar thickness per series index;
                ' e.g. a 100 px slot with 38 px bars gives offsets of 12.5 and 50.5 before
                ' rounding to whole pixels.
                lngY = CLng(r.Top + lngBarThicknessWithMargin * 0.125 + lngBarThickness * i)

                'Obtain ramp colors
                m_CalculateColorRamp(i, clrLevel, clrShadowPR, clrShadowPA, clrAliasLine, True)

                zz = m_arrSeries(i).GetEnumerator
                While zz.MoveNext
                    ' Any exception skips the value silently. The slot still advances for a
                    ' skipped value, so the following values keep their places.
                    Try
                        ' j is the signed bar length from the baseline, (value - min - middle) /
                        ' range * width; e.g. with min -50, middle 50, range 100 and width 400, a
                        ' value of 25 gives +100 (rightward) and -25 gives -100 (leftward).
                        j = CLng((zz.Current - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Width - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width)
                        ' A negative length becomes a rectangle that ends at the baseline with
                        ' width -j; a zero length is widened to 1 px so that the value stays
                        ' visible.
                        If j < 0 Then
                            rect = New Rectangle(lngOriginY + j, lngY, -j, lngBarThickness)
                            m_DrawRectShadow(rect, clrLevel, clrShadowPR)
                        Else
                            If j = 0 Then j = 1
                            rect = New Rectangle(lngOriginY, lngY, j, lngBarThickness)
                            ' The colors are passed in opposite order for the two directions,
                            ' matching the fill pass, so that the clrLevel end always sits at the
                            ' baseline.
                            m_DrawRectShadow(rect, clrShadowPR, clrLevel)
                        End If
                        ' Moves to the same series position in the next category slot.
                        lngY += lngBarThicknessWithMargin

                    Catch ex As Exception
                        lngY += lngBarThicknessWithMargin
                    End Try
                End While
            Next

        End If


        For i = 0 To k
            lngY = CLng(r.Top + lngBarThicknessWithMargin * 0.125 + lngBarThickness * i)

            'Obtain ramp colors
            m_CalculateColorRamp(i, clrLevel, clrShadowPR, clrShadowPA, clrAliasLine, True)

            zz = m_arrSeries(i).GetEnumerator
            While zz.MoveNext
                Try
                    j = CLng((zz.Current - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Width - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Width)
                    If j < 0 Then
                        rect = New Rectangle(lngOriginY + j, lngY, -j, lngBarThickness)
                        Using gbBar As New LinearGradientBrush(rect, clrShadowPR, clrLevel, LinearGradientMode.Horizontal)
                            _g.FillRectangle(gbBar, rect)
                        End Using
                    Else
                        If j = 0 Then j = 1
                        rect = New Rectangle(lngOriginY, lngY, j, lngBarThickness)
                        Using gbBar As New LinearGradientBrush(rect, clrLevel, clrShadowPR, LinearGradientMode.Horizontal)
                            _g.FillRectangle(gbBar, rect)
                        End Using
                    End If

                    ' Only bars thicker than 5 px get the 2 px black outline.
                    If rect.Height > 5 Then
                        Using penBorder As New Pen(Color.Black, 2)
                            _g.DrawRectangle(penBorder, rect)
                        End Using
                    End If

                    'Show value
                    If m_blnShowValues Then
                        ' The caption stores a label point, the bar rectangle, the text and the
                        ' bar's end point: 10 px left of a leftward bar or 20 px right of a
                        ' rightward one, vertically centered on the bar.
                        If j < 0 Then
                            m_vcc.AddCaption(New ValueCaption(rect.Left - 10, CInt(rect.Top + rect.Height / 2), rect, CStr(zz.Current), rect.Left, CInt(rect.Top + rect.Height / 2)))
                        Else
                            m_vcc.AddCaption(New ValueCaption(rect.Right + 20, CInt(rect.Top + rect.Height / 2), rect, CStr(zz.Current), rect.Right, CInt(rect.Top + rect.Height / 2)))
                        End If
                    End If

                    lngY += lngBarThicknessWithMargin

                Catch ex As Exception
                    lngY += lngBarThicknessWithMargin
                End Try
            End While

        Next

    End Sub

#End Region

#Region "RoundedBarGraph"
    ''' <summary>
    ''' Vertical variant: categories run left to right and bars grow up or down from a horizontal
    ''' baseline, each drawn as a rounded rectangle with a bell-shaped gradient.
    ''' </summary>
    Private Sub m_DrawRoundedBarGraph(ByVal r As Rectangle)
        Dim clr1, clr2, clrShadowPR, clrShadowPA As Color
        Dim lngBarThickness, lngBarThicknessWithMargin As Single
        Dim zz As IEnumerator
        Dim lngOriginY As Long
        Dim lngBarHeight As Long
        Dim i As Long
        Dim k As Long
        Dim sngY As Single
        Dim gb As LinearGradientBrush
        Dim rect As RectangleF

        Dim sf As New StringFormat
        Dim roundedRect As RoundedRectangle
        If m_lngNumX = 0 Then Exit Sub

        k = UBound(m_arrSeries)
        ' Slot and bar widths stay Single here, so bars are not snapped to whole pixels; e.g. a
        ' 500 px width with 3 categories gives 166.67 px slots.
        lngBarThicknessWithMargin = CSng(r.Width / m_lngNumX)
        lngBarThickness = lngBarThicknessWithMargin * (0.75 / (k + 1))

        ' The baseline y is measured up from r.Bottom by the middle/range fraction of the height;
        ' positive heights extend above it.
        lngOriginY = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)

        sf.Alignment = StringAlignment.Center

        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        If m_blnShadow Then
            For i = 0 To k
                'Obtain ramp colors
                m_CalculateColorRamp(i, clr2, clrShadowPR, clrShadowPA, clr1, True)
                ' Despite its name, sngY is the bar's x position: the 1/8 slot margin plus one bar
                ' width per series index.
                sngY = CSng(r.Left + lngBarThickness * i + lngBarThicknessWithMargin * 0.125)

                zz = m_arrSeries(i).GetEnumerator
                While zz.MoveNext
                    Try
                        'Reverse result because axis for bars go from bottom(Min) to top(Max)
                        lngBarHeight = CLng((zz.Current - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
                        ' A negative height is drawn downward from the baseline with -lngBarHeight
                        ' as its height; otherwise the top is lngBarHeight above the baseline,
                        ' e.g. a baseline at 300 and a height of 80 give a top of 220, and a zero
                        ' height is raised to 1 px.
                        If lngBarHeight < 0 Then
                            rect = New RectangleF(sngY, lngOriginY, lngBarThickness, -lngBarHeight)
                            m_DrawRectShadow(rect, clr2, clrShadowPR)
                        Else
                            If lngBarHeight = 0 Then lngBarHeight = 1
                            rect = New RectangleF(sngY, CSng(lngOriginY - lngBarHeight), lngBarThickness, lngBarHeight)
                            m_DrawRectShadow(rect, clrShadowPR, clr2)
                        End If
                        sngY += lngBarThicknessWithMargin

                    Catch ex As Exception

                    End Try
                End While
            Next
        End If

        For i = 0 To k
            'Obtain ramp colors
            m_CalculateColorRamp(i, clr2, clrShadowPR, clrShadowPA, clr1, True)
            sngY = CSng(r.Left + lngBarThickness * i + lngBarThicknessWithMargin * 0.125)

            zz = m_arrSeries(i).GetEnumerator
            While zz.MoveNext
                Try
                    'Reverse result because axis for bars go from bottom(Min) to top(Max)
                    lngBarHeight = CLng((zz.Current - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
                    If lngBarHeight < 0 Then
                        rect = New RectangleF(sngY, lngOriginY, lngBarThickness, -lngBarHeight)
                        gb = New LinearGradientBrush(rect, clrShadowPR, clr2, LinearGradientMode.Horizontal)
                        ' SetSigmaBellShape(0.5) puts clr2 at the bar's horizontal center and
                        ' fades to clrShadowPR at both sides, which gives the rounded shading.
                        gb.SetSigmaBellShape(0.5F)
                        ' The drawing itself is handed to RoundedRectangle on _g, with black and
                        ' the gradient brush.
                        roundedRect = New RoundedRectangle(_g, rect, 0.7F)
                        roundedRect.Render(Color.Black, gb)

                    Else
                        If lngBarHeight = 0 Then lngBarHeight = 1
                        rect = New RectangleF(sngY, CSng(lngOriginY - lngBarHeight), lngBarThickness, lngBarHeight)
                        gb = New LinearGradientBrush(rect, clrShadowPR, clr2, LinearGradientMode.Horizontal)
                        gb.SetSigmaBellShape(0.5F)
                        roundedRect = New RoundedRectangle(_g, rect, 0.7F)
                        roundedRect.Render(Color.Black, gb)

                    End If

                    ' Captions are queued when values are shown and also when only hot spots are
                    ' on.
                    If m_blnShowValues Or m_blnHotSpots Then
                        If lngBarHeight < 0 Then
                            ' For a downward bar, rect.Top - lngBarHeight is its bottom edge, so
                            ' the label goes 10 px below that edge and is anchored there; an
                            ' upward bar gets its label 10 px above its top.
                            m_vcc.AddCaption(New ValueCaption(CInt(rect.Left + rect.Width / 2), CInt(rect.Top - lngBarHeight + 10S), rect, CStr(zz.Current), CInt(rect.Left + rect.Width / 2), CInt(rect.Top - lngBarHeight)))
                        Else
                            m_vcc.AddCaption(New ValueCaption(CInt(rect.Left + rect.Width / 2), CInt(rect.Top - 10S), rect, CStr(zz.Current), CInt(rect.Left + rect.Width / 2), CInt(rect.Top)))
                        End If
                    End If
                    sngY += lngBarThicknessWithMargin

                Catch ex As Exception

                End Try
            End While
        Next


    End Sub
#End Region

#Region "CylinderGraph"
    ''' <summary>
    ''' Same layout as the rounded bars, but on whole-pixel Rectangles that are filled directly with
    ''' the bell gradient and always outlined with a 1 px black pen.
    ''' </summary>
    Private Sub m_DrawCylinderGraph(ByVal r As Rectangle)
        Dim clr1, clr2, clrShadowPR, clrShadowPA As Color
        Dim lngBarThickness, lngBarThicknessWithMargin As Single
        Dim zz As IEnumerator
        Dim lngOriginY As Long
        Dim lngBarHeight As Long
        Dim i As Long
        Dim k As Long
        Dim sngY As Single
        Dim gb As LinearGradientBrush
        Dim rect As Rectangle
        Dim sf As New StringFormat

        If m_lngNumX = 0 Then Exit Sub

        k = UBound(m_arrSeries)
        lngBarThicknessWithMargin = CSng(r.Width / m_lngNumX)
        lngBarThickness = lngBarThicknessWithMargin * (0.75 / (k + 1))

        lngOriginY = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)

        sf.Alignment = StringAlignment.Center

        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        If m_blnShadow Then
            For i = 0 To k
                'Obtain ramp colors
                m_CalculateColorRamp(i, clr2, clrShadowPR, clrShadowPA, clr1, True)
                sngY = CSng(r.Left + lngBarThickness * i + lngBarThicknessWithMargin * 0.125)

                zz = m_arrSeries(i).GetEnumerator
                While zz.MoveNext
                    Try
                        'Reverse result because axis for bars go from bottom(Min) to top(Max)
                        lngBarHeight = CLng((zz.Current - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
                        If lngBarHeight < 0 Then
                            ' CInt rounds x and width to whole pixels, so neighbouring bars may
                            ' differ by a pixel, while sngY keeps the fractional position and the
                            ' rounding error does not build up across slots.
                            rect = New Rectangle(CInt(sngY), lngOriginY, CInt(lngBarThickness), CInt(-lngBarHeight))
                            m_DrawRectShadow(rect, clr2, clrShadowPR)
                        Else
                            If lngBarHeight = 0 Then lngBarHeight = 1
                            rect = New Rectangle(CInt(sngY), CInt(lngOriginY - lngBarHeight), CInt(lngBarThickness), CInt(lngBarHeight))
                            m_DrawRectShadow(rect, clrShadowPR, clr2)
                        End If
                        sngY += lngBarThicknessWithMargin

                    Catch ex As Exception

                    End Try
                End While
            Next
        End If

        For i = 0 To k
            'Obtain ramp colors
            m_CalculateColorRamp(i, clr2, clrShadowPR, clrShadowPA, clr1, True)
            sngY = CSng(r.Left + lngBarThickness * i + lngBarThicknessWithMargin * 0.125)

            zz = m_arrSeries(i).GetEnumerator
            While zz.MoveNext
                Try
                    'Reverse result because axis for bars go from bottom(Min) to top(Max)
                    lngBarHeight = CLng((zz.Current - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
                    If lngBarHeight < 0 Then
                        rect = New Rectangle(CInt(sngY), lngOriginY, CInt(lngBarThickness), CInt(-lngBarHeight))
                        gb = New LinearGradientBrush(rect, clrShadowPR, clr2, LinearGradientMode.Horizontal)
                        gb.SetSigmaBellShape(0.5F)
                        _g.FillRectangle(gb, rect)
                    Else
                        If lngBarHeight = 0 Then lngBarHeight = 1
                        rect = New Rectangle(CInt(sngY), CInt(lngOriginY - lngBarHeight), CInt(lngBarThickness), CInt(lngBarHeight))
                        gb = New LinearGradientBrush(rect, clrShadowPR, clr2, LinearGradientMode.Horizontal)
                        ' As in the rounded bars, the bell shape puts clr2 at the center of the
                        ' bar and clrShadowPR at its edges.
                        gb.SetSigmaBellShape(0.5F)
                        _g.FillRectangle(gb, rect)
                    End If

                    _g.DrawRectangle(New Pen(Color.Black, 1), rect)

                    If m_blnShowValues Or m_blnHotSpots Then
                        If lngBarHeight < 0 Then
                            m_vcc.AddCaption(New ValueCaption(CInt(rect.Left + rect.Width / 2), CInt(rect.Top - lngBarHeight + 10S), rect, CStr(zz.Current), CInt(rect.Left + rect.Width / 2), CInt(rect.Top - lngBarHeight)))
                        Else
                            m_vcc.AddCaption(New ValueCaption(CInt(rect.Left + rect.Width / 2), CInt(rect.Top - 10S), rect, CStr(zz.Current), CInt(rect.Left + rect.Width / 2), CInt(rect.Top)))
                        End If
                    End If
                    sngY += lngBarThicknessWithMargin

                Catch ex As Exception

                End Try
            End While
        Next

    End Sub
#End Region

#Region "Pictures"
    ''' <summary>
    ''' Draws each bar as its series' picture stretched into the bar rectangle; there is no shadow
    ''' pass here.
    ''' </summary>
    Private Sub m_DrawPictureGraph(ByVal r As Rectangle)
        Dim clr1, clr2, clrShadowPR, clrShadowPA As Color
        Dim lngBarThickness, lngBarThicknessWithMargin As Single
        Dim lngBarHeight As Long
        Dim zz As IEnumerator
        Dim lngOriginY As Long
        Dim i As Long
        Dim k As Long
        Dim sngY As Single
        Dim rect As Rectangle
        Dim sf As New StringFormat

        If m_lngNumX = 0 Then Exit Sub

        k = UBound(m_arrSeries)
        lngBarThicknessWithMargin = CSng(r.Width / m_lngNumX)
        lngBarThickness = lngBarThicknessWithMargin * (0.75 / (k + 1))

        lngOriginY = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)

        sf.Alignment = StringAlignment.Center

        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap

        For i = 0 To k
            'Obtain ramp colors
            m_CalculateColorRamp(i, clr2, clrShadowPR, clrShadowPA, clr1, True)
            sngY = CSng(r.Left + lngBarThickness * i + lngBarThicknessWithMargin * 0.125)

            zz = m_arrSeries(i).GetEnumerator
            While zz.MoveNext
                Try
                    'Reverse result because axis for bars go from bottom(Min) to top(Max)
                    lngBarHeight = CLng((zz.Current - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)
                    If lngBarHeight < 0 Then
                        rect = New Rectangle(CInt(sngY), lngOriginY, CInt(lngBarThickness), CInt(-lngBarHeight))
                    Else
                        If lngBarHeight = 0 Then lngBarHeight = 1
                        rect = New Rectangle(CInt(sngY), CInt(lngOriginY - lngBarHeight), CInt(lngBarThickness), CInt(lngBarHeight))
                    End If

                    ' A series without a picture leaves its bars blank, but the captions below are
                    ' still queued for them.
                    If Not m_arrSeriesPictures(i) Is Nothing Then

                        ' DrawImage scales the picture to rect, so it is stretched to the bar's
                        ' height and width.
                        _g.g.DrawImage(m_arrSeriesPictures(i), rect)
                    End If

                    If m_blnShowValues Or m_blnHotSpots Then
                        If lngBarHeight < 0 Then
                            m_vcc.AddCaption(New ValueCaption(CInt(rect.Left + rect.Width / 2), CInt(rect.Top - lngBarHeight + 10S), rect, CStr(zz.Current), CInt(rect.Left + rect.Width / 2), CInt(rect.Top - lngBarHeight)))
                        Else
                            m_vcc.AddCaption(New ValueCaption(CInt(rect.Left + rect.Width / 2), CInt(rect.Top - 10S), rect, CStr(zz.Current), CInt(rect.Left + rect.Width / 2), CInt(rect.Top)))
                        End If
                    End If
                    sngY += lngBarThicknessWithMargin

                Catch ex As Exception

                End Try
            End While
        Next

    End Sub

#End Region

#End Region

End Class
