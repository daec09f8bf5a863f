' Renders bubble, stacked-share, stacked-absolute and line charts into a given rectangle on the
' shared _g graphics object, and draws series points with per-series style, size and color. Each
' chart method returns at once when m_lngNumX is zero, then walks m_arrSeries one series at a time
' through enumerators and maps each value to pixels using the shared min, range and middle fields.
' When values or hotspots are enabled, each drawn item adds a ValueCaption with a clickable zone
' to m_vcc. The two stacked charts first total each column's height, then run an optional shadow
' pass on a copy of those totals, then a fill pass that lowers each column's running top as it
' goes. Exceptions from a single item are caught and ignored, so a bad item is skipped while its
' index and X position still advance.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms.Design
Imports System.Xml.Serialization
Partial Public Class Super2d3dGraph
    Inherits UserControl
    Implements ICloneable

#Region "Members"
    '/ \brief Array who contains all series data
    '/ \brief Array who contains the color of every series

    '/ \brief Array who contains the line style of every series

    '/ \brief Middle value between all series
    '/ \brief Middle value between all series

    '/ \brief Values font
    '/ \brief System horizontal valuees
    '/ \brief Show values over Series area
    '/ \brief Paint objects with their own shadows
    '/ \brief Size for points
    '/ \brief Show hotspots
    '/ \brief Saves clickable zones

    '/ array to point diferent point size for every single serie
    '/ array to point diferent point style for every single serie
    '/ array to point diferent point color for every single serie

#End Region

#Region "Draw Methods"
#Region "Bubble Chart"
    ''' <summary>
    ''' Dibuja la gráfica estilo Bubble Chart
    ''' </summary>
    ''' <param name="r"></param>
    ''' <remarks></remarks>
    Private Sub m_DrawBubbleGraph(ByVal r As Rectangle)
        Dim c1 As Color
        Dim c2 As Color
        Dim c3 As Color
        Dim c4 As Color
        Dim w As Double
        Dim ef As IEnumerator
        Dim intSerie As Integer
        Dim lngPosX As Long
        Dim lngPosY As Long
        Dim intValue As Integer
        Dim MaxSeries As Integer
        Dim dblX As Double
        Dim dblY As Double
        Dim rect As Rectangle
        Dim rect_x As Rectangle
        Dim value As Double
        Dim sf As New StringFormat()
        Dim lngNumElementos As Long
        Dim sizeOfZ As Double

        ' Needed because the column width below divides r.Width by m_lngNumX.
        If Me.m_lngNumX = 0 Then Return

        ' Pixel width of the largest Z value formatted with "N"; a bubble narrower than this gets
        ' its caption placed above it instead of inside it.
        sizeOfZ = _g.MeasureString(m_dblSeriesMaxZ.ToString("N"), m_ValuesFont).Width

        MaxSeries = UBound(m_arrSeries)
        Dim incre As Double = r.Width / m_lngNumX
        w = incre * (3 / 4 / (MaxSeries + 1))

        ' Pixel position of the middle value. The per-item formulas subtract the same middle term
        ' and add it back through these, so the net X is r.Left + (x - min) / rangeX * r.Width;
        ' e.g. min 0, range 100, width 400, left 10 and x = 25 give 110. Storing these in Long
        ' truncates the middle term, which can shift points by under a pixel.
        lngPosX = r.Left + m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width
        lngPosY = r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height

        sf.Alignment = StringAlignment.Far
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.FormatFlags = StringFormatFlags.NoWrap


        For intSerie = 0 To MaxSeries
            intValue = 0
            ' Each series item is expected to be an array of X, Y and Z.
            ef = m_arrSeries(intSerie).GetEnumerator

            Do While ef.MoveNext
                Try
                    ' A non-array item ends the whole drawing, including later series, not just
                    ' the current one.
                    If Not IsArray(ef.Current) Then Return

                    ' Fills c1 and c3 for the bubble gradient and c2 and c4 for its shadow
                    ' gradient.
                    m_CalculateColorRampFromItem(intSerie, intValue, c1, c3, c2, c4, True, 0.2)

                    dblX = (ef.Current(0) - m_dblSeriesMinX) / m_dblSeriesRangeX * r.Width - (m_dblSeriesMiddleX / m_dblSeriesRangeX * r.Width) + lngPosX
                    ' Subtracted from the bottom-based middle because screen Y grows downward.
                    dblY = lngPosY - ((ef.Current(1) - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))

                    ' Bubble diameter grows with |Z| relative to the Z range; e.g. a max radius of
                    ' 60, Z = -10 and a range of 20 give 30 px.
                    value = Me.m_BubbleMaxRadius * Math.Abs(ef.Current(2)) / m_dblSeriesRangeZ

                    ' Diameters under one pixel are raised to 3 px so the bubble and its hotspot
                    ' stay visible; values from 1 up to 3 are kept as they are.
                    If value < 1 Then value = 3
                    ' en vez de círculo, crea una elipse dentro del rectángulo
                    rect_x = New Rectangle(dblX - value / 2, dblY - value / 2, value, value)

                    ' Only positive Z values get the gradient fill and shadow; zero or negative Z
                    ' is drawn as a plain white bubble.
                    If ef.Current(2) > 0 Then
                        If Me.m_blnShadow Then
                            Dim curveOffset As New GraphicsPath()
                            Dim PGB_ As PathGradientBrush
                            ' The shadow is a copy of the bubble moved 5 px right and down,
                            ' painted first so the bubble covers most of it.
                            rect = Rectangle.FromLTRB(rect_x.X, rect_x.Y, rect_x.Right, rect_x.Bottom)
                            rect.Offset(5, 5)

                            curveOffset.AddEllipse(rect)
                            PGB_ = New PathGradientBrush(curveOffset)
                            PGB_.SurroundColors = New Color() {c2}
                            PGB_.CenterColor = c4
                            _g.FillBubble(PGB_, rect)
                            PGB_.Dispose()
                            curveOffset.Dispose()
                        End If

                        Dim curveOffsetX As New GraphicsPath()
                        Dim PGB__X As PathGradientBrush

                        curveOffsetX.AddEllipse(rect_x)
                        PGB__X = New PathGradientBrush(curveOffsetX)
                        ' Moving the gradient center a quarter diameter up and left gives the
                        ' bubble an off-center highlight.
                        PGB__X.CenterPoint = New PointF(dblX - value / 4, dblY - value / 4)
                        PGB__X.SurroundColors = New Color() {c1}
                        PGB__X.CenterColor = c3
                        _g.FillBubble(PGB__X, rect_x)
                        PGB__X.Dispose()
                        curveOffsetX.Dispose()
                    Else
                        Using sb As New SolidBrush(Color.White)
                            _g.FillBubble(sb, rect_x)
                        End Using
                    End If
                    ' Every bubble, including the white ones, gets a faint black outline at alpha
                    ' 32.
                    Using p As New Pen(Color.FromArgb(32, 0, 0, 0))
                        _g.DrawEllipse(p, rect_x)
                    End Using

                    If Me.m_blnShowValues Or m_blnHotSpots Then

                        Dim cap As ValueCaption

                        ' A wide enough bubble carries its Z value centered inside it; otherwise
                        ' the text goes 15 px above the bubble's top edge and the bubble center is
                        ' passed as well.
                        If value > sizeOfZ Then
                            cap = New ValueCaption(intSerie, intValue, dblX, dblY, CSng(ef.Current(2)))
                        Else
                            Dim posY As Double
                            posY = dblY - 15 - value / 2
                            cap = New ValueCaption(intSerie, intValue, dblX, posY, CStr(ef.Current(2)), dblX, dblY)
                        End If

                        ' The clickable zone is the circle inside the bubble's bounding square.
                        cap.AddZoneCircle(rect_x)
                        m_vcc.AddCaption(cap)
                    End If
                Catch ex As Exception

                End Try
                ' Incremented even when the item failed, so color lookups and caption indices stay
                ' aligned with item positions.
                intValue += 1
            Loop
        Next
    End Sub
#End Region
#Region "Acum Chart"
    ''' <summary>
    ''' Draws a graph to accumulate series total sum
    ''' </summary>
    ''' <param name="r">The rectangle to draw the graph</param>
    ''' <remarks></remarks>
    Private Sub m_DrawAcumGraph(ByVal r As Rectangle)
        Dim c1 As Color
        Dim c2 As Color
        Dim c3 As Color
        Dim c4 As Color
        Dim dblValueY As Double
        Dim wbar As Double
        Dim ef As IEnumerator
        Dim sup, inf, rangeval As Double
        Dim maxy, maxserie As Integer
        Dim intValue As Integer
        Dim intSerie As Integer
        Dim incre As Double
        Dim MaxSeries As Integer
        Dim BarX As Double
        Dim AcumValueY() As Double
        Dim AcumValue() As Double
        Dim rect As Rectangle
        Dim rect_x As Rectangle
        Dim intValue_x As Integer
        Dim sf As New StringFormat()

        If Me.m_lngNumX = 0 Then Return

        MaxSeries = UBound(m_arrSeries)
        incre = r.Width / m_lngNumX
        ' Bar width is derived from the column width by m_sngCalcThickness.
        wbar = Me.m_sngCalcThickness(incre)

        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        ' One running height per column. A column index past m_lngNumX throws inside the Try, and
        ' that item is skipped.
        ReDim AcumValueY(m_lngNumX)
        ' First pass: sum every series' bar height per column so each column's stack top is known
        ' before drawing. A value's height is its share of that column's m_arrSeriesSum scaled to
        ' r.Height; e.g. |value| 50, column sum 200 and height 300 give 75 px.
        For intSerie = 0 To MaxSeries
            intValue = -1
            ef = m_arrSeries(intSerie).GetEnumerator
            Do While ef.MoveNext()
                Try
                    intValue += 1
                    If m_arrSeriesSum(intValue) <> 0 Then
                        dblValueY = (Math.Abs(ef.Current) / m_arrSeriesSum(intValue)) * r.Height
                        ' Only a negative column sum can give a negative height here; such heights
                        ' are clamped to zero.
                        If dblValueY <= 0 Then
                            dblValueY = 0
                        End If
                    Else
                        dblValueY = 0
                    End If
                    AcumValueY(intValue) += dblValueY
                Catch ex As Exception
                End Try
            Loop
        Next

        ' The shadow pass works on a copy so AcumValueY still holds the full stack tops for the
        ' fill pass.
        If Me.m_blnShadow Then
            AcumValue = AcumValueY.Clone()
            For intSerie = 0 To MaxSeries
                ' Each series restarts at the center of the first column, shifted left by half a
                ' bar.
                BarX = r.Left + incre / 2 - wbar / 2

                intValue = -1
                ef = m_arrSeries(intSerie).GetEnumerator
                Do While ef.MoveNext()
                    Try
                        intValue += 1
                        m_CalculateColorRampFromItem(intSerie, intValue, c1, c3, c2, c4, True, 0.2)
                        If m_arrSeriesSum(intValue) <> 0 Then
                            dblValueY = (Math.Abs(ef.Current) / m_arrSeriesSum(intValue)) * r.Height
                            If dblValueY <= 0 Then
                                dblValueY = 0
                            End If
                        Else
                            dblValueY = 0
                        End If
                        ' Heights that round to zero are not drawn but are still subtracted, so
                        ' the next series starts at the right place.
                        If CInt(dblValueY) > 0 Then
                            ' Series 0 sits at the top of the stack: with heights of 30 and 70 px,
                            ' series 0 spans from bottom-100 to bottom-70, then the running top
                            ' drops to 70 for series 1.
                            rect = New Rectangle(BarX, r.Bottom - AcumValue(intValue), wbar, dblValueY)

                            m_DrawRectShadow(rect, c1, c3)
                        End If
                        AcumValue(intValue) -= dblValueY
                    Catch ex As Exception
                    End Try
                    ' Advanced after the Try, so a failed item still moves the next bar to the
                    ' following column.
                    BarX += incre
                Loop
            Next
        End If
        For intSerie = 0 To MaxSeries
            BarX = r.Left + incre / 2 - wbar / 2

            intValue = -1
            ef = m_arrSeries(intSerie).GetEnumerator
            Do While ef.MoveNext()
                Try
                    intValue += 1
                    m_CalculateColorRampFromItem(intSerie, intValue, c1, c3, c2, c4, True, 0.2)
                    If m_arrSeriesSum(intValue) <> 0 Then
                        dblValueY = (Math.Abs(ef.Current) / m_arrSeriesSum(intValue)) * r.Height
                        If dblValueY <= 0 Then
                            dblValueY = 0
                        End If
                    Else
                        dblValueY = 0
                    End If
                    If CInt(dblValueY) > 0 Then
                        ' Same top-down layout as the shadow pass, drawn with a vertical gradient
                        ' from c1 to c3.
                        rect = New Rectangle(BarX, r.Bottom - AcumValueY(intValue), wbar, dblValueY)
                        Dim LGB_ As New LinearGradientBrush(rect, c1, c3, LinearGradientMode.Vertical)
                        _g.FillRectangle(LGB_, rect)
                        LGB_.Dispose()

                        ' The outline uses the series' own border pen.
                        _g.DrawRectangle(Me.m_arrSeriesBorderStyle(intSerie), rect)
                        If Me.m_blnShowValues Or m_blnHotSpots Then
                            Dim cap As ValueCaption
                            ' The caption sits at the bar's center and shows the absolute value,
                            ' not the percentage share.
                            cap = New ValueCaption(intSerie, intValue, BarX + (wbar / 2), r.Bottom - AcumValueY(intValue) + dblValueY / 2, Math.Abs(ef.Current))
                            cap.AddZoneRectangle(rect)
                            m_vcc.AddCaption(cap)
                        End If
                    End If
                    ' Lowering the running top by this item's height makes it the top of the next
                    ' series' bar in this column.
                    AcumValueY(intValue) -= dblValueY
                Catch ex As Exception
                End Try
                BarX += incre
            Loop
        Next
    End Sub
#End Region
#Region "AcumFixed Chart"
    ''' <summary>
    ''' Draws a graph to accumulate series total sum
    ''' this version receives a range to draw absolute
    ''' </summary>
    ''' <param name="r">The rectangle to draw the graph</param>
    ''' <remarks></remarks>
    Private Sub m_DrawAcumFixedGraph(ByVal r As Rectangle)
        Dim c1 As Color
        Dim c2 As Color
        Dim c3 As Color
        Dim c4 As Color
        Dim dblValueY As Double
        Dim wbar As Double
        Dim ef As IEnumerator
        Dim sup, inf, rangeval As Double
        Dim maxy, maxserie As Integer
        Dim intValue As Integer
        Dim intSerie As Integer
        Dim incre As Double
        Dim MaxSeries As Integer
        Dim BarX As Double
        Dim AcumValueY() As Double
        Dim AcumValue() As Double
        Dim rect As Rectangle
        Dim rect_x As Rectangle
        Dim intValue_x As Integer
        Dim sf As New StringFormat()

        If Me.m_lngNumX = 0 Then Return

        MaxSeries = UBound(m_arrSeries)
        incre = r.Width / m_lngNumX
        wbar = Me.m_sngCalcThickness(incre)

        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center

        ReDim AcumValueY(m_lngNumX)
        For intSerie = 0 To MaxSeries
            intValue = -1
            ef = m_arrSeries(intSerie).GetEnumerator
            Do While ef.MoveNext()
                Try
                    intValue += 1
                    ' Unlike the share chart, heights are scaled against the single
                    ' m_dblSeriesMaxYAcum, so columns can differ in total height; e.g. max 500,
                    ' |value| 100 and height 250 give 50 px.
                    If m_dblSeriesMaxYAcum <> 0 Then
                        dblValueY = (Math.Abs(ef.Current) / m_dblSeriesMaxYAcum) * r.Height
                        ' Only positive heights add to the stack total.
                        If dblValueY > 0 Then
                            AcumValueY(intValue) += dblValueY
                        End If
                    End If
                Catch ex As Exception
                End Try
            Loop
        Next

        If Me.m_blnShadow Then
            AcumValue = AcumValueY.Clone()
            For intSerie = 0 To MaxSeries
                BarX = r.Left + incre / 2 - wbar / 2

                intValue = -1
                ef = m_arrSeries(intSerie).GetEnumerator
                Do While ef.MoveNext()
                    Try
                        intValue += 1
                        m_CalculateColorRampFromItem(intSerie, intValue, c1, c3, c2, c4, True, 0.2)
                        If m_dblSeriesMaxYAcum <> 0 Then
                            dblValueY = (Math.Abs(ef.Current) / m_dblSeriesMaxYAcum) * r.Height
                            ' The shadow pass uses the same positive-only test as the totals pass,
                            ' so its running tops match.
                            If dblValueY > 0 Then
                                rect = New Rectangle(CInt(BarX), r.Bottom - AcumValue(intValue), wbar, dblValueY)
                                m_DrawRectShadow(rect, c1, c3)
                                AcumValue(intValue) -= dblValueY
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                    BarX += incre
                Loop
            Next
        End If
        For intSerie = 0 To MaxSeries
            BarX = r.Left + incre / 2 - wbar / 2

            intValue = -1
            ef = m_arrSeries(intSerie).GetEnumerator
            Do While ef.MoveNext()
                Try
                    intValue += 1
                    m_CalculateColorRampFromItem(intSerie, intValue, c1, c3, c2, c4, True, 0.2)
                    If m_dblSeriesMaxYAcum <> 0 Then
                        dblValueY = (Math.Abs(ef.Current) / m_dblSeriesMaxYAcum) * r.Height
                        ' The fill pass draws only heights that round to at least one pixel but
                        ' subtracts every height, so smaller sub-bars still lower the running top.
                        If CInt(dblValueY) > 0 Then
                            rect = New Rectangle(CInt(BarX), r.Bottom - AcumValueY(intValue), wbar, dblValueY)
                            Dim LGB_ As New LinearGradientBrush(rect, c1, c3, LinearGradientMode.Vertical)
                            _g.FillRectangle(LGB_, rect)
                            LGB_.Dispose()

                            _g.DrawRectangle(Me.m_arrSeriesBorderStyle(intSerie), rect)
                            If Me.m_blnShowValues Or m_blnHotSpots Then
                                Dim cap As ValueCaption
                                cap = New ValueCaption(intSerie, intValue, BarX + (wbar / 2), r.Bottom - AcumValueY(intValue) + dblValueY / 2, Math.Abs(ef.Current))
                                cap.AddZoneRectangle(rect)
                                m_vcc.AddCaption(cap)
                            End If
                        End If
                        AcumValueY(intValue) -= dblValueY
                    End If
                Catch ex As Exception
                End Try
                ' X advances per item whether or not a bar was drawn.
                BarX += incre
            Loop
        Next
    End Sub
#End Region
#Region "Line Chart"
    Private Sub m_DrawLineGraph(ByVal r As Rectangle)
        Dim posy As Long
        Dim oldy As Double
        Dim intValue As Long
        Dim ef As IEnumerator
        Dim intValue_y As Long
        Dim intSerie As Long
        Dim posx As Double
        Dim maxserie As Long
        Dim oldposy As Long
        Dim sf As New StringFormat()
        Dim lngMeasureHeight As Integer
        Dim sngHalfIncre As Double

        If Me.m_lngNumX = 0 Then Return

        maxserie = UBound(m_arrSeries)

        ' Height of one line of value text, used to keep captions clear of the point.
        lngMeasureHeight = _g.MeasureString("0", m_ValuesFont).Height
        ' sngHalfIncre holds the full column width; it stays 0 when there is one column, so the
        ' single point lands at r.Left.
        If m_lngNumX > 1 Then
            sngHalfIncre = (r.Width / m_lngNumX)
        End If

        ' Pixel Y of the middle value; each point is plotted at this baseline minus its offset.
        posy = r.Bottom - m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height

        For intSerie = 0 To maxserie
            posx = r.Left + sngHalfIncre / 2
            ' oldy holds the previous point's X, not a Y value.
            oldy = posx
            ' Long.MinValue marks that this series has no previous point yet, so its first point
            ' starts the line without drawing a segment.
            oldposy = Long.MinValue
            intValue_y = 0
            ef = m_arrSeries(intSerie).GetEnumerator
            Do While ef.MoveNext()
                Try
                    ' Nothing items draw nothing but keep oldposy, so the line bridges the gap to
                    ' the next real value while the X spacing is kept.
                    If ef.Current IsNot Nothing Then
                        posx = r.Left + sngHalfIncre / 2 + intValue_y * (r.Width / m_lngNumX)
                        ' Offset above the baseline is (value - min - middle) / range * height;
                        ' e.g. min 0, middle 50, range 100, height 200 and value 80 give 60 px.
                        ' The Long target rounds it to whole pixels.
                        intValue = ((ef.Current - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))
                        If oldposy <> Long.MinValue Then
                            _g.DrawLine(m_arrSeriesLineStyle(intSerie), oldy, posy - oldposy, posx, posy - intValue)
                        End If

                        oldy = posx
                        If Me.m_blnShowValues Or m_blnHotSpots Then
                            ' The caption goes above a point that is higher than the previous one,
                            ' and above the first point because of the sentinel; otherwise it goes
                            ' below. It is offset by the point size, half a text line and 5 px,
                            ' and the point itself is passed as the last pair.
                            If oldposy < intValue Then
                                m_vcc.AddCaption(New ValueCaption(intSerie, intValue_y, posx, posy - intValue - m_PointSize - lngMeasureHeight / 2 - 5, CStr(ef.Current), posx, posy - intValue))
                            Else
                                m_vcc.AddCaption(New ValueCaption(intSerie, intValue_y, posx, posy - intValue + m_PointSize + lngMeasureHeight / 2 + 5, CStr(ef.Current), posx, posy - intValue))
                            End If
                        End If

                        oldposy = intValue
                    End If
                Catch ex As Exception

                End Try
                intValue_y += 1
            Loop
        Next
        ' Points are drawn in a separate pass after all lines so they sit on top of every series'
        ' segments.
        If m_blnShowPoints Then
            For intSerie = 0 To maxserie
                posx = r.Left + sngHalfIncre / 2
                ef = m_arrSeries(intSerie).GetEnumerator
                Do While ef.MoveNext()
                    Try
                        If ef.Current IsNot Nothing Then
                            intValue = ((ef.Current - m_dblSeriesMinY) / m_dblSeriesRangeY * r.Height - (m_dblSeriesMiddleY / m_dblSeriesRangeY * r.Height))

                            DrawPoint(posx, posy - intValue, intSerie)
                        End If

                    Catch ex As Exception

                    End Try
                    ' Advances for every item, including Nothing and failed ones, matching the
                    ' column spacing used in the line pass.
                    posx += sngHalfIncre
                Loop
            Next
        End If

    End Sub
#End Region
#End Region


#Region "privado"
    ''' <summary>
    '''     Dibuja el punto para el renderer de valores utilizando la configuración
    '''     de los puntos definida en las series que se están dibujando.
    ''' </summary>
    ''' <param name="p">Punto que se va a dibujar</param>
    ''' <param name="serie">Serie a la que pertenece el punto</param>
    ''' <remarks>
    '''     La condificaión de puntos fue incluida hace poco y no
    '''     todas las gráficas la utilizan.</remarks>
    ''' <history>
    '''     1 de Enero de 2016:   Creado
    ''' </history>
    Friend Sub DrawPoint(ByVal p As PointF, ByVal serie As Integer)
        ' Unpacks the PointF and uses the per-series point settings of the overload that takes
        ' coordinates.
        DrawPoint(p.X, p.Y, serie)
    End Sub

    ''' <summary>
    '''     Dibuja un punto en la posición indicada utilizando el estilo de puntos
    '''     especificado para la serie que se indica.
    ''' </summary>
    ''' <param name="posx">Posición X donde se dibuja el punto, se interpreta que está centrado</param>
    ''' <param name="posy">Posición Y donde se dibuja el punto, se interpreta que está centrado</param>
    ''' <param name="serie">Serie del punto para tener acceso a la info.</param>
    ''' <remarks>
    '''     Los colores y tamaños y estilo de puntos puede personalizarse para cada
    '''     serie por separado siempre que se hayan inicializado los arreglos. Si
    '''     no se inicializan se utiliza la configuración para todas.
    ''' </remarks>
    ''' <history>
    '''     1 de Enero de 2016:   Creado
    ''' </history>
    Friend Sub DrawPoint(ByVal posx As Double, ByVal posy As Double, ByVal serie As Integer)
        Dim c As Color
        Dim puntoPersonalizadoColor As Boolean
        Dim st As STYLEPOINT, s As Double


        ' The global point style applies unless a per-series style array exists and reaches this
        ' series index.
        st = m_PointStyle
        If Not m_SeriesPointStyle Is Nothing Then
            If UBound(m_SeriesPointStyle) >= serie Then
                st = m_SeriesPointStyle(serie)
            End If
        End If
        ' The square style always uses size 1; other styles use the per-series size when its array
        ' reaches this index, else m_PointSize.
        If st = STYLEPOINT.STYLEPOINT_SQUARE Then
            s = 1
        Else
            s = m_PointSize
            If Not m_SeriesPointSize Is Nothing Then
                If UBound(m_SeriesPointSize) >= serie Then
                    s = m_SeriesPointSize(serie)
                End If
            End If
        End If

        ' A per-series point color takes priority; otherwise the series color is used when its
        ' array reaches this index; otherwise c stays at the default Color value.
        puntoPersonalizadoColor = False
        If Not m_SeriesPointColor Is Nothing Then
            If UBound(m_SeriesPointColor) >= serie Then
                c = m_SeriesPointColor(serie)
                puntoPersonalizadoColor = True
            End If
        End If
        If Not puntoPersonalizadoColor And UBound(m_arrSeriesColor) >= serie Then
            c = m_arrSeriesColor(serie)
        End If
        ' Hands the resolved style, color and size to the overload that takes them explicitly.
        DrawPoint(posx, posy, st, c, s)
    End Sub

#End Region

End Class
