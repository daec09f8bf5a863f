Option Explicit On 

Imports System.ComponentModel.Design.Serialization
Imports System.ComponentModel.Design
Imports System.Collections

Imports Microsoft.Win32



Imports Super2d3dGraphLibrary.SuperGraph

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
    Implements ICloneable

#Region "Declaraciones varibles"
    ' Variables para almacenar las series
    ' Variables para almacenar cada serie y su limite

    ' Legends of the graph

    ' Generic drawing object.


    ' Check if the series fill style have been set.
#End Region

#Region "Draw functions"
    Friend Sub DrawPoint(ByVal posx As Double, ByVal posy As Double, ByVal style As STYLEPOINT, ByVal col As Color, ByVal pointSize As Double)
        Dim x, y, w, h As Double

        ' The rectangle is a square of side pointSize centered on the position, rounded to whole
        ' pixels by CInt.
        x = posx - pointSize / 2
        y = posy - pointSize / 2
        w = pointSize
        h = pointSize

        Dim r As New Rectangle(CInt(x), CInt(y), CInt(w), CInt(h))
        Dim t() As PointF


        Select Case style
            Case STYLEPOINT.STYLEPOINT_SQUARE_FILLED
                ' Filled styles get a black outline. Outline-only styles draw in the series color.
                Using brush As New SolidBrush(col)
                    _g.FillRectangle(brush, r)
                End Using
                _g.DrawRectangle(m_penBlack, r)
            Case STYLEPOINT.STYLEPOINT_CIRCLE_FILLED
                Using brush As New SolidBrush(col)
                    _g.FillEllipse(brush, r)
                End Using
                _g.DrawEllipse(m_penBlack, r)
            Case STYLEPOINT.STYLEPOINT_TRIANGLE_FILLED
                ReDim t(2)
                ' The triangle points up: apex above the center and base below it, each half the
                ' size away.
                t(0) = New PointF(CSng(posx), CSng(posy - pointSize / 2))
                t(1) = New PointF(CSng(posx + pointSize / 2), CSng(posy + pointSize / 2))
                t(2) = New PointF(CSng(posx - pointSize / 2), CSng(posy + pointSize / 2))
                Using brush As New SolidBrush(col)
                    _g.FillPolygon(brush, t)
                End Using
                _g.DrawPolygon(m_penBlack, t)
            Case STYLEPOINT.STYLEPOINT_SQUARE
                Dim pen As New Pen(col)
                _g.DrawRectangle(pen, r)
                pen.Dispose()
            Case STYLEPOINT.STYLEPOINT_CIRCLE
                Dim pen As New Pen(col)
                _g.DrawEllipse(pen, r)
                pen.Dispose()
            Case STYLEPOINT.STYLEPOINT_TRIANGLE
                ReDim t(2)
                t(0) = New PointF(CSng(posx), CSng(posy - pointSize / 2))
                t(1) = New PointF(CSng(posx + pointSize / 2), CSng(posy + pointSize / 2))
                t(2) = New PointF(CSng(posx - pointSize / 2), CSng(posy + pointSize / 2))
                Dim pen As New Pen(col)
                _g.DrawPolygon(pen, t)
                pen.Dispose()
        End Select
    End Sub

    Private Sub m_DrawPointGraph(ByVal r As Rectangle)
        Dim colorDark, colorLight As Color
        Dim temp As Long

        Dim i, j As Integer
        Dim sf As New StringFormat

        Dim numSeries As Integer

        Dim posxStart As Double
        Dim posxStep As Double
        Dim posy As Long

        ' Sino hay valores salimos
        If m_lngNumX = 0 Then Exit Sub

        ' UBound is the last index, so the loop covers every series.
        numSeries = UBound(m_arrSeries)

        posxStep = 0
        ' With a single value the step stays 0, so that point sits on r.Left.
        If m_lngNumX > 1 Then
            posxStep = (r.Width / m_lngNumX)
        End If
        ' This is the baseline. Since temp subtracts the same middle term, the point lands at
        ' r.Bottom - (value - min) / range * height. With min 0, range 100 and height 200, a value
        ' of 25 is 50 px above the bottom.
        posy = CLng(r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height)

        ' Run every series
        For i = 0 To numSeries
            posxStart = r.Left + posxStep / 2

            colorDark = ControlPaint.Dark(m_arrSeriesColor(i), 0.2!)
            colorLight = ControlPaint.Light(m_arrSeriesColor(i), 0.2!)

            j = 0
            For Each sumTemp As Object In m_arrSeries(i)
                Try
                    ' Get the every value
                    temp = CLng(((sumTemp - m_dblSeriesMinY) / m_dblSeriesRangeY) * r.Height - (m_dblSeriesMiddleY / m_dblSeriesRangeY) * r.Height)

                    ' Draw the point
                    Me.DrawPoint(posxStart, posy - temp, i)


                    ' Add values...
                    If m_blnShowValues Or m_blnHotSpots Then
                        ' The caption goes 15 px above the point and keeps the point itself as its
                        ' anchor.
                        m_vcc.AddCaption(New ValueCaption(i, j, posxStart, posy - temp - 15, CStr(sumTemp), posxStart, posy - temp))
                    End If

                    j += 1
                    posxStart = posxStart + posxStep
                Catch ex As Exception
                End Try
            Next

        Next

    End Sub

    ''' <summary>
    ''' Draw a label in a specific position with an automatic calculation for its area.
    ''' </summary>
    ''' <param name="label">The text to draw.</param>
    ''' <param name="position">The position of the label. When drawing, it will calculate a bounding rectangle
    ''' using the position as the top-left corner.</param>
    ''' <param name="font">The font used to draw the label and to calculate the bound rectangle.</param>
    ''' <param name="textColor">The color for the text.</param>
    ''' <param name="backgroundColor">The color for the background (filling) of the label.</param>
    ''' <param name="outlineColor">The color used to draw the boundaries of the rectangle.</param>
    ''' <param name="shadowOffset">How much to offset the shadow. Make this 0 for no shadow.</param>
    ''' <param name="shadowColor">The color of the shadow.</param>
    ''' <returns>The rectangle area where the string has been drawn.</returns>
    Friend Function DrawLabel(ByVal label As String, ByVal position As PointF, ByVal font As Font, _
      ByVal textColor As Color, ByVal backgroundColor As Color, _
      ByVal outlineColor As Color, ByVal shadowOffset As Integer, ByVal shadowColor As Color) As RectangleF

        ' Zero offsets and zero min and max width mean no wrapping and no minimum. The label is
        ' centered and flips side automatically.
        Return DrawLabel(label, position, 0.0F, 0.0F, font, textColor, backgroundColor, _
                outlineColor, shadowOffset, shadowColor, 0.0F, 0.0F, StringAlignment.Center, MARKER_LABEL_POSITION.AUTOMATIC)

    End Function

    ''' <summary>
    ''' Draw a label in a specific position with an automatic calculation for its area.
    ''' </summary>
    ''' <param name="label">The text to draw.</param>
    ''' <param name="position">The position of the label. When drawing, it will calculate a bounding rectangle
    ''' using the position as the top-left corner.</param>
    ''' <param name="offsetX">Add this offset to the label for the horizontal position.</param>
    ''' <param name="offsetY">Add this offset to the label for the vertical position.</param>
    ''' <param name="font">The font used to draw the label and to calculate the bound rectangle.</param>
    ''' <param name="textColor">The color for the text.</param>
    ''' <param name="backgroundColor">The color for the background (filling) of the label.</param>
    ''' <param name="outlineColor">The color used to draw the boundaries of the rectangle.</param>
    ''' <param name="shadowOffset">How much to offset the shadow. Make this 0 for no shadow.</param>
    ''' <param name="shadowColor">The color of the shadow.</param>
    ''' <param name="minWidth">The minimum width for the rectangle.</param>
    ''' <param name="maxWidth">The maximum width for the rectangle.</param>
    ''' <param name="textAlignment">The text alignment.</param>
    ''' <param name="labelPosition">Where to place the label relative to the position.</param>
    ''' <returns>The rectangle area where the string has been drawn.</returns>
    Friend Function DrawLabel(ByVal label As String, ByVal position As PointF, ByVal offsetX As Single, ByVal offsetY As Single, ByVal font As Font, _
      ByVal textColor As Color, ByVal backgroundColor As Color, _
      ByVal outlineColor As Color, ByVal shadowOffset As Integer, ByVal shadowColor As Color, _
      ByVal minWidth As Single, ByVal maxWidth As Single, ByVal textAlignment As StringAlignment, ByVal labelPosition As MARKER_LABEL_POSITION) As RectangleF
        Dim recMain, recText, recShadow As RectangleF
        Dim size As SizeF
        Dim sf As New StringFormat

        sf.Alignment = textAlignment
        sf.LineAlignment = StringAlignment.Near

        If maxWidth > 0 Then
            ' A positive maxWidth wraps the text to that width, with height capped at 200.
            size = _g.MeasureString(label, font, New Size(CInt(maxWidth), 200), sf)
        Else
            size = _g.MeasureString(label, font)
        End If

        ' Make sure that the minimum width is the needed.
        If size.Width < minWidth Then size.Width = minWidth

        ' Add an area around the text, so it won't be so close to the rectangle.
        recMain.Size = New SizeF(size.Width + 4, size.Height + 2)

        ' In automatic mode the label flips to the left when its right edge would pass the chart
        ' width. It then ends offsetX short of the position.
        If (labelPosition = MARKER_LABEL_POSITION.AUTOMATIC And (position.X + size.Width + offsetX > m_rectChart.Width)) Or (labelPosition = MARKER_LABEL_POSITION.ALWAYS_LEFT) Then ' if right exceeds the max. width
            position.X = position.X - (recMain.Width + offsetX)
        Else
            position.X = position.X + offsetX
        End If
        position.Y = position.Y + offsetY


        ' Shadow
        If shadowOffset > 0 Then
            ' The shadow is drawn before the background so the label covers all but its offset
            ' edge.
            recShadow.Size = recMain.Size
            recShadow.Offset(position)
            recShadow.Offset(shadowOffset, shadowOffset)
            _g.FillRoundedRectangle(recShadow, 5, Color.FromArgb(128, shadowColor), shadowColor)
        End If

        ' Background
        recMain.Offset(position)
        _g.FillRoundedRectangle(recMain, 8, outlineColor, backgroundColor)

        ' Text
        recText.Size = size
        recText.Offset(position)

        If sf.LineAlignment = StringAlignment.Near Then
            ' The text box is moved 2 px into the padded frame.
            recText.Offset(2, 2)
        Else
            recText.Offset(0, 2)
        End If

        Using brush As New SolidBrush(textColor)
            _g.DrawString(label, font, brush, recText, sf)
        End Using
        sf.Dispose()

        ' The returned area is the text box only, without the padding or the shadow.
        Return recText
    End Function


#End Region

#Region "Graph Radar"
    Private Sub m_DrawPieGraph(ByVal r As Rectangle)
        Dim colorDark, colorLight, colorDark2, colorLight2 As Color, temp As Double

        Dim i As Long, x As Object

        Dim startAngle, DegresSeriesI As Double

        Dim pieBounds, pieBounds2, pieBounds3 As Rectangle

        Dim sf As New StringFormat
        Dim s As String

        Dim pcaption, add, radioGraph As Double

        Dim pen As Pen

        ' Sino hay valores salimos
        If m_lngNumX = 0 Then Exit Sub

        ' Set styles
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        ' Graph main area
        If r.Width > r.Height Then
            ' The pie uses the largest square centered in r. For a 400x300 r at the origin, that
            ' is 300x300 at left 50.
            pieBounds = New Rectangle(CInt(r.Left + r.Width / 2 - r.Height / 2), r.Top, r.Height, r.Height)
        Else
            pieBounds = New Rectangle(r.Left, CInt(r.Top + r.Height / 2 - r.Width / 2), r.Width, r.Width)
        End If

        ' check selected items
        For i = 0 To UBound(m_arrItemsHighlight)
            If m_arrItemsHighlight(CInt(i)) <> "" Then Exit For
        Next

        If i <= UBound(m_arrItemsHighlight) Then
            ' at least one selected
            i = CLng(pieBounds.Width * 0.1)
            ' Any highlighted slice shrinks the pie by 10% of its side, half on each side, leaving
            ' room for the 10% explode offset. A 300 px square becomes 270 px, inset 15 px.
            pieBounds = New Rectangle(CInt(pieBounds.Left + i / 2), CInt(pieBounds.Top + i / 2), CInt(pieBounds.Width - i), CInt(pieBounds.Height - i))
        End If

        ' Shadow
        pieBounds2 = New Rectangle(pieBounds.Left + 5, pieBounds.Top - 5, pieBounds.Width, pieBounds.Height)
        ' Calulate max. width of the caption

        pcaption = 0
        For i = 0 To UBound(m_arrItemsLegend)
            s = m_arrItemsLegend(CInt(i))
            If s <> "" Then
                ' "99%" is a sample suffix, so the width reserved for captions covers a two-digit
                ' percentage.
                s += " (99%)"
            Else
                s = "99%"
            End If

            add = _g.MeasureString(s, m_ValuesFont).Width

            If add > pcaption Then
                pcaption = add
            End If
        Next i
        ' Handle special case without values and legends...
        If pcaption = 0 Then pcaption = _g.MeasureString("Item 9 100%", m_ValuesFont).Width

        ' run every serie

        startAngle = -90

        ' Check for  the shadow
        If m_blnShadow Then
            i = 0
            For Each x In m_arrSeries(0)
                Try
                    ' Check for the series Color
                    If i <= UBound(m_arrSeriesColor) Then
                        If m_blnSolidColor Then
                            colorDark = m_arrSeriesColor(CInt(i))
                            colorLight = colorDark
                        Else
                            colorDark = ControlPaint.Dark(m_arrSeriesColor(CInt(i)), 0.2!)
                            colorLight = ControlPaint.Light(m_arrSeriesColor(CInt(i)), 0.2!)
                        End If

                        ' Alpha 100 makes the shadow pass translucent.
                        colorDark2 = Color.FromArgb(100, CInt(colorDark.R), CInt(colorDark.G), CInt(colorDark.B))
                        colorLight2 = Color.FromArgb(100, CInt(colorLight.R), CInt(colorLight.G), CInt(colorLight.B))
                    End If

                    ' Slice angle is the value's magnitude over the series-0 total, so negative
                    ' values draw like positive ones. With a total of 200, a value of 50 takes 90
                    ' degrees.
                    DegresSeriesI = (Math.Abs(x) * 360!) / m_dblSeriesRangeSumY(0)

                    ' Add selected offset
                    pieBounds3 = pieBounds2

                    If UBound(m_arrItemsHighlight) >= i Then
                        If m_arrItemsHighlight(CInt(i)) <> "" Then
                            ' The explode direction is the slice's middle angle. A slice from -90
                            ' spanning 90 degrees on a 270 px pie moves about 19 px right and 19
                            ' px up.
                            add = (startAngle + DegresSeriesI / 2) * Math.PI / 180
                            pieBounds3.Offset(CInt(Math.Cos(add) * pieBounds3.Width * 0.1), CInt(Math.Sin(add) * pieBounds3.Height * 0.1))
                        End If
                    End If

                    Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(pieBounds3, colorDark2, colorLight2, Drawing2D.LinearGradientMode.Vertical)
                        _g.FillPie(brush, pieBounds3, CSng(startAngle), CSng(DegresSeriesI))
                    End Using

                    startAngle = startAngle + DegresSeriesI
                    i = i + 1
                Catch ex As Exception
                End Try
            Next
        End If


        ' Graph
        i = 0

        ' Check for  the Background
        startAngle = -90

        ' run every serie
        For Each x In m_arrSeries(0)
            Try
                ' Check for negative numbers

                DegresSeriesI = (Math.Abs(x) * 360!) / m_dblSeriesRangeSumY(0)


                ' Add selected offset
                pieBounds3 = pieBounds
                If UBound(m_arrItemsHighlight) >= i Then
                    If m_arrItemsHighlight(CInt(i)) <> "" Then
                        add = (startAngle + DegresSeriesI / 2) * Math.PI / 180
                        pieBounds3.Offset(CInt(Math.Cos(add) * pieBounds.Width * 0.1), CInt(Math.Sin(add) * pieBounds3.Height * 0.1))
                    End If
                End If


                If m_blnSeriesFillStyleSet Then
                    If IsArray(m_arrSeriesFillStyle) Then
                        ' If the fill-style array is shorter than the series, the slice is left
                        ' unfilled, but its angle still advances.
                        If UBound(m_arrSeriesFillStyle) >= i Then
                            _g.FillPie(m_arrSeriesFillStyle(CInt(i)), pieBounds3, CSng(startAngle), CSng(DegresSeriesI))
                        End If
                    End If
                Else

                    ' Check for the series Color
                    If i <= UBound(m_arrSeriesColor) Then

                        If m_blnSolidColor Then
                            colorDark = m_arrSeriesColor(CInt(i))
                            colorLight = colorDark
                        Else
                            colorDark = ControlPaint.Dark(m_arrSeriesColor(CInt(i)), 0.2!)
                            colorLight = ControlPaint.Light(m_arrSeriesColor(CInt(i)), 0.2!)
                        End If

                        colorDark2 = Color.FromArgb(100, CInt(colorDark.R), CInt(colorDark.G), CInt(colorDark.B))
                        colorLight2 = Color.FromArgb(100, CInt(colorLight.R), CInt(colorLight.G), CInt(colorLight.B))
                    End If


                    Using brush As New System.Drawing.Drawing2D.LinearGradientBrush(pieBounds3, colorDark, colorLight, Drawing2D.LinearGradientMode.Vertical)
                        _g.FillPie(brush, pieBounds3, CSng(startAngle), CSng(DegresSeriesI))
                    End Using
                End If


                ' Draw border
                If m_PieBorderStyle.Color <> Color.Transparent Then
                    pen = m_PieBorderStyle
                Else
                    pen = New Pen(colorDark2)
                End If
                ' Bevel joins stop the sharp center corner of thin slices from spiking past the
                ' pie.
                pen.LineJoin = Drawing2D.LineJoin.Bevel
                _g.DrawPie(pen, pieBounds3, CSng(startAngle), CSng(DegresSeriesI))
                If pen IsNot m_PieBorderStyle Then pen.Dispose()

                ' Add values...
                If m_blnShowValues Or m_blnHotSpots Then
                    ' Name of the item
                    If UBound(m_arrItemsLegend) >= i Then
                        s = m_arrItemsLegend(CInt(i))
                    Else
                        ' This fallback is used when the legend array is shorter than the series.
                        s = "Item " & (i + 1)
                    End If

                    ' CInt rounds half to even, so 12.5% shows as 12 %.
                    add = CInt(Math.Abs(x) * 100 / m_dblSeriesRangeSumY(0))

                    If s <> "" Then
                        s += " (" & add.ToString("0") & " %)"
                    Else
                        s = add.ToString("0") & " %"
                    End If

                    ' positon analisys
                    radioGraph = Math.Cos(startAngle * Math.PI / 180) * (pieBounds.Width / 2)

                    ' Calculate the Width of the slice
                    add = Math.Cos((startAngle + DegresSeriesI) * Math.PI / 180) * (pieBounds.Width / 2)

                    ' This is the horizontal span between the slice's two rim points. It is
                    ' compared with the widest caption to decide whether the text fits inside. A
                    ' slice from -90 to 0 degrees spans one radius.
                    add = Math.Abs(Math.Max(add, radioGraph) - Math.Min(add, radioGraph))

                    ' Middle of the caption
                    radioGraph = Math.Cos((startAngle + DegresSeriesI / 2) * Math.PI / 180) * (pieBounds3.Width / 2)

                    temp = Math.Sin((startAngle + DegresSeriesI / 2) * Math.PI / 180) * (pieBounds3.Height / 2)

                    Dim vc As ValueCaption = Nothing

                    Select Case m_ValuesLocationStyle
                        Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
                            ' Check if the caption fit
                            If add > pcaption Then
                                vc = New ValueCaption(0, CInt(i), radioGraph * 0.7 + pieBounds3.Left + pieBounds3.Width / 2, temp * 0.7 + pieBounds3.Top + pieBounds3.Height / 2, s, DegresSeriesI, radioGraph * 0.7 + pieBounds3.Left + pieBounds3.Width / 2, temp * 0.7 + pieBounds3.Top + pieBounds3.Height / 2, 0, 0)
                            Else
                                vc = New ValueCaption(0, CInt(i), radioGraph + pieBounds3.Left + pieBounds3.Width / 2, temp + pieBounds3.Top + pieBounds3.Height / 2, s, DegresSeriesI, radioGraph * 0.9 + pieBounds3.Left + pieBounds3.Width / 2, temp * 0.9 + pieBounds3.Top + pieBounds3.Height / 2, 0, 0)
                            End If

                        Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_DEFAULT
                            vc = New ValueCaption(0, i, radioGraph + pieBounds3.Left + pieBounds3.Width / 2, temp + pieBounds3.Top + pieBounds3.Height / 2, s, DegresSeriesI)

                        Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
                            ' Check if the caption fit

                            If radioGraph > 0 Then
                                vc = New ValueCaption(0, CInt(i), pieBounds3.Right + 5 + pcaption / 2, temp * 0.9 + pieBounds3.Top + pieBounds3.Height / 2, s, DegresSeriesI, radioGraph * 0.9 + pieBounds3.Left + pieBounds3.Width / 2, temp * 0.9 + pieBounds3.Top + pieBounds3.Height / 2, 0, 1)
                            Else
                                vc = New ValueCaption(0, CInt(i), pieBounds3.Left - 5 - pcaption / 2, temp * 0.9 + pieBounds3.Top + pieBounds3.Height / 2, s, DegresSeriesI, radioGraph * 0.9 + pieBounds3.Left + pieBounds3.Width / 2, temp * 0.9 + pieBounds3.Top + pieBounds3.Height / 2, 0, -1)
                            End If
                    End Select


                    vc.AddZonePie(pieBounds3, startAngle, DegresSeriesI)

                    m_vcc.AddCaption(vc)
                End If

                startAngle = startAngle + DegresSeriesI
                i = i + 1
            Catch ex As Exception
            End Try
        Next


    End Sub


    Private Sub m_RefreshGraphRadar(ByRef r As Rectangle)
        If Not IsNothing(m_GridBackgroundImage) Then
            ' Check if is transparent
            If m_GridBackgroundImageTransparency > 0 Then
                ' With Transparency
                '  references: http://www.codeproject.com/bitmap/Colormatrix.asp

                Dim imageMatrix As Imaging.ColorMatrix = New Imaging.ColorMatrix(New Single()() _
                   {New Single() {1, 0, 0, 0, 0}, New Single() {0, 1, 0, 0, 0}, New Single() {0, 0, 1, 0, 0}, _
                    New Single() {0, 0, 0, CSng(m_GridBackgroundImageTransparency / 100), 0}, New Single() {0, 0, 0, 0, 1}})

                Dim imageAttributes As Imaging.ImageAttributes = New Imaging.ImageAttributes()
                imageAttributes.SetColorMatrix(imageMatrix, Imaging.ColorMatrixFlag.Default, Imaging.ColorAdjustType.Bitmap)

                ' The image is stretched to fill r.
                _g.g.DrawImage(m_GridBackgroundImage, r, 0, 0, m_GridBackgroundImage.Width, m_GridBackgroundImage.Height, GraphicsUnit.Pixel, imageAttributes)
            Else
                ' Without Transparency
                _g.g.DrawImage(m_GridBackgroundImage, r)
            End If
        End If


        ' The background is drawn first so the radar chart paints over it.
        m_DrawRadarGraph(r)

    End Sub

#End Region


End Class
