' Renders the chart onto a bitmap and lays out the title, plot area, legend, data table, hotspot
' caption and border around it. m_RefreshGraph converts the bitmap's pixel size to points and
' carves the plot rectangle out of the canvas in a fixed order. It then hands the plot rectangle
' to the horizontal or vertical renderer and places the legend relative to what is left.
' m_DrawLegendGetCaptions must run before either legend drawer, because both read the flattened
' m_arrLegendCaptions and m_arrLegendColors arrays it fills. In composite mode the background,
' title, legend, data table, border and end-of-paint events are all skipped.
Imports System
Imports System.ComponentModel
Imports System.Collections
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class Super2D3dGraph
	Inherits System.Windows.Forms.UserControl


	<Description("Refresco del gráfico; esta función llama a las demás")> _
	Private Sub m_RefreshGraph(ByRef m_surface As Bitmap)
		Try
			Dim intHeight As Integer, intLegendWidth As Integer, toConvert As New Rectangle, g As Graphics
			' The page unit is set to points below, so pixel sizes are scaled by 72/resolution;
			' for example, 960 pixels at 96 dpi gives 960*72/96 = 720 points.
			Dim canvasWidth As Integer = m_surface.Width * 72 / m_lngResolution
			Dim canvasHeight As Integer = m_surface.Height * 72 / m_lngResolution
			g = Graphics.FromImage(m_surface)
			Try
			g.PageUnit = GraphicsUnit.Point
			g.SmoothingMode = m_Quality
			' Only these two quality modes change the text hint; any other SmoothingMode keeps the
			' Graphics default.
			Select Case m_Quality
				Case SmoothingMode.AntiAlias : g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
				Case SmoothingMode.HighQuality : g.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
			End Select
			_g.Prepare(g, canvasWidth, canvasHeight)
			' BeginPaint fires after the canvas is prepared but before anything is drawn, so
			' handlers draw underneath the chart.
			RaiseEvent BeginPaint(g)

			If Not (m_blnCompositeMode) Then
				ValidateParameters()
				m_DrawBackground()
			End If
			Dim lngCanvasVertIni As Long = m_intMarginTop
			Dim fmt As New StringFormat
			fmt.Alignment = StringAlignment.Center : fmt.LineAlignment = StringAlignment.Center
			' When a title line is drawn in either branch, the plot area starts 30 points lower;
			' with no title and the flag set, no space is reserved.
			If m_blnLicenseActivated = False Then
				If Not (m_blnCompositeMode) Then _g.DrawString(m_strTitle & " (purchase at www.chartmaker.example)", m_TitleFont, New SolidBrush(m_TitleColor), canvasWidth \ 2, 20, fmt)
				lngCanvasVertIni += 30
			ElseIf m_strTitle <> "" Then
				If Not (m_blnCompositeMode) Then _g.DrawString(m_strTitle, m_TitleFont, New SolidBrush(m_TitleColor), canvasWidth / 2, 20, fmt)
				lngCanvasVertIni += 30
			End If

			' toConvert is a new empty rectangle, so its Top adds 0 and the plot area starts at
			' the margin plus any title offset.
			Dim toWork As New Rectangle(m_intMarginLeft, toConvert.Top + lngCanvasVertIni, (canvasWidth - m_intMarginLeft - m_intMarginRight), (canvasHeight - lngCanvasVertIni - m_intMarginBottom))
			' The flag is set before compositing and cleared in Finally, so if m_RefreshComposite
			' re-enters this method it takes the single-chart branch instead of compositing again.
			If m_Charts.Count > 1 And Not (m_blnCompositing) Then
				m_blnCompositing = True
				Try
					m_RefreshComposite()
				Finally
					m_blnCompositing = False
				End Try
			Else
				If IsArray(m_arrSeries) Then
					If m_blnLegend Then
						' The 35 points beyond the widest caption leave room for the swatch and
						' padding; the bottom-corner alignments shrink the plot here, before the
						' data table height is taken off.
						intLegendWidth = m_intLegendMaxWidth() + 35
						m_intLegendHeight = _g.MeasureString("A", m_LegendFont).Height
						Select Case m_LegendAlignment
							Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_RIGHT : toWork = New Rectangle(toWork.Left, toWork.Top, toWork.Width - intLegendWidth, toWork.Height)
							Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_LEFT : toWork = New Rectangle(toWork.Left + intLegendWidth, toWork.Top, toWork.Width - intLegendWidth, toWork.Height)
						End Select
					End If

					If m_blnDataTable Then
						' Row height is measured on the first series legend, so that array needs
						' at least one element here.
						Dim intRowHeight As Integer = _g.MeasureString(m_arrSeriesLegend(0), m_LegendFont).Height
						' The extra row holds the item labels; for example, a 12-point row, 3
						' series and item labels give (12+5)*4+25 = 93 points taken from the
						' bottom.
						If (UBound(m_arrItemsLegend) > 0) And m_blnItemsLegend Then
							intHeight = (intRowHeight + 5) * (Me.m_intNumSeries + 1) + 25
						Else
							intHeight = (intRowHeight + 5) * Me.m_intNumSeries + 25
						End If
						toWork = New Rectangle(toWork.Left, toWork.Top, toWork.Width, toWork.Height - intHeight)
					End If

					If m_blnLegend Then
						Select Case m_LegendAlignment
							Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_CENTER : toWork = New Rectangle(toWork.Left, toWork.Top + m_intLegendHeight + 10, toWork.Width, toWork.Height - m_intLegendHeight - 10)
							Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_CENTER : toWork = New Rectangle(toWork.Left, toWork.Top, toWork.Width, toWork.Height - m_intLegendHeight - 10)
							Case STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_RIGHT, STYLEALIGNMENT.STYLEALIGNMENT_TOP_RIGHT : toWork = New Rectangle(toWork.Left, toWork.Top, toWork.Width - intLegendWidth, toWork.Height)
							Case STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_LEFT, STYLEALIGNMENT.STYLEALIGNMENT_TOP_LEFT : toWork = New Rectangle(toWork.Left + intLegendWidth, toWork.Top, toWork.Width - intLegendWidth, toWork.Height)
						End Select
					End If

					' These limits test the control's own pixel size, not the canvas in points,
					' and nothing is plotted when there are no X values.
					If Me.Height > 60 And Me.Width > 80 And m_lngNumX > 0 Then
						If m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Then
							m_RefreshGraphHorizontal(toWork)
						Else
							m_RefreshGraphVertical(toWork)
						End If
					End If

					If Not (m_blnCompositeMode) Then
						If m_blnLegend And m_lngNumX > 0 Then
							' The captions must be rebuilt before placement because their count
							' sets the legend height.
							m_DrawLegendGetCaptions()
							Dim lngNumCaptions As Integer = m_arrLegendCaptions.Length
							' The legend is centred on the shrunken plot area and kept at least 20
							' points from the top; for example, bottom 400, height 300, 5 captions
							' 12 high gives 400-150-30 = 220.
							Dim lngTopLegend As Integer = Math.Max(toWork.Bottom - toWork.Height / 2 - (m_intLegendHeight * lngNumCaptions / 2), 20)
							Dim toDraw As New Rectangle
							Select Case m_LegendAlignment
								Case STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_RIGHT
									toDraw = New Rectangle(canvasWidth - intLegendWidth - 10, lngTopLegend, intLegendWidth, m_intLegendHeight * lngNumCaptions + 60)
									m_DrawLegendVertical(toDraw)
								Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_RIGHT
									toDraw = New Rectangle(canvasWidth - intLegendWidth - 10, canvasHeight - (m_intLegendHeight * lngNumCaptions) - 70, intLegendWidth, m_intLegendHeight * lngNumCaptions + 60)
									m_DrawLegendVertical(toDraw)
								Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_LEFT
									toDraw = New Rectangle(0, canvasHeight - (m_intLegendHeight * lngNumCaptions) - 70, intLegendWidth, m_intLegendHeight * lngNumCaptions + 60)
									m_DrawLegendVertical(toDraw)
								Case STYLEALIGNMENT.STYLEALIGNMENT_MIDDLE_LEFT
									toDraw = New Rectangle(0, lngTopLegend, intLegendWidth, m_intLegendHeight * lngNumCaptions + 60)
									m_DrawLegendVertical(toDraw)
								Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_LEFT
									toDraw = New Rectangle(0, 10, intLegendWidth, m_intLegendHeight * lngNumCaptions + 60)
									m_DrawLegendVertical(toDraw)
								Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_RIGHT
									toDraw = New Rectangle(canvasWidth - intLegendWidth - 10, 10, intLegendWidth, m_intLegendHeight * lngNumCaptions + 60)
									m_DrawLegendVertical(toDraw)
								Case STYLEALIGNMENT.STYLEALIGNMENT_TOP_CENTER
									toDraw = New Rectangle(0, 30, canvasWidth, m_intLegendHeight)
									m_DrawLegendHorizontal(toDraw)
								Case STYLEALIGNMENT.STYLEALIGNMENT_BOTTOM_CENTER
									' intHeight is still 0 when no data table was measured, so the
									' bottom-centre legend then sits 25 points above the canvas
									' bottom.
									toDraw = New Rectangle(0, canvasHeight - intHeight - m_intLegendHeight - 25, canvasWidth, m_intLegendHeight)
									m_DrawLegendHorizontal(toDraw)
							End Select
						End If

						' The data table sits 10 points above the canvas bottom and uses the
						' height reserved earlier, so it shares the space taken from toWork.
						If m_blnDataTable And m_lngNumX > 0 Then m_DrawDataTable(New Rectangle(toWork.Left, canvasHeight - intHeight - 10, toWork.Width - 20, intHeight))
					End If
				End If
			End If

			' The caption is drawn in composite mode too, as a callout box with a pointer on its
			' left side.
			If m_caption Is Nothing = False Then
				Dim strText As String = m_caption.Value(m_strValuesFormat)
				Dim fntFont As New Font(m_ValuesFont, Drawing.FontStyle.Bold + Drawing.FontStyle.Italic)
				Dim sz As SizeF = _g.MeasureString(strText, fntFont)
				Dim lngWidth As Integer = sz.Width, lngHeight As Integer = sz.Height
				' This shifts the stored m_caption itself, not a local copy; it is restored after drawing.
				m_caption.Y -= 11
				Dim pts() As PointF = New PointF(6) {}
				pts(0) = New PointF(m_caption.X, m_caption.Y)
				pts(1) = New PointF(m_caption.X + lngWidth + 10, m_caption.Y)
				pts(2) = New PointF(m_caption.X + lngWidth + 10, m_caption.Y + lngHeight + 6)
				pts(3) = New PointF(m_caption.X, m_caption.Y + lngHeight + 6)
				' Points 4 to 6 form the pointer: it leaves the left edge at a quarter and three
				' quarters of the text height and reaches half that height to the left, at
				' mid-height.
				pts(4) = New PointF(m_caption.X, m_caption.Y + lngHeight * 0.75 + 3)
				pts(5) = New PointF(m_caption.X - lngHeight * 0.5, m_caption.Y + lngHeight / 2 + 3)
				pts(6) = New PointF(m_caption.X, m_caption.Y + lngHeight * 0.25 + 3)
				Dim grafo As New Drawing2D.GraphicsPath()
				grafo.AddPolygon(pts)
				' The filled copy offset by 3 points in 25 percent black acts as a drop shadow;
				' the transform is reset before the box itself is drawn.
				_g.TranslateTransform(3, 3)
				_g.FillPath(New SolidBrush(Color.FromArgb(64, 0, 0, 0)), grafo)
				_g.ResetTransform()
				_g.FillPolygon(New SolidBrush(m_HotSpotBackColor), pts)
				_g.DrawPolygon(New Pen(m_BorderColor), pts)
				_g.DrawString(strText, fntFont, New SolidBrush(m_HotSpotColor), m_caption.X + 5, m_caption.Y + 3)
				' Restores the 11-point shift made above, so repeated refreshes do not move the
				' caption.
				m_caption.Y += 11
			End If

			If Not (m_blnCompositeMode) Then
				' A 5-point pen centred on the canvas edge leaves about half its width visible
				' inside the bitmap.
				_g.DrawRectangle(New Pen(New SolidBrush(m_BorderColor), 5), New Rectangle(0, 0, canvasWidth, canvasHeight))
				If Not m_blnLicenseActivated Then
					' The notice box lands at a random spot within the left three quarters of the
					' plot width and 25 points below its top, so its position changes on each
					' refresh.
					Dim intLeft As Integer = Int(Rnd() * toWork.Width * 0.75) + toWork.Left
					Dim intTop As Integer = Int(Rnd() * (toWork.Height)) + toWork.Top + 25
					_g.FillRectangle(New SolidBrush(Color.White), New RectangleF(intLeft - 4, intTop - 4, 113, 38))
					_g.FillRectangle(New SolidBrush(Color.Red), New RectangleF(intLeft, intTop, 105, 30))
					If m_blnUltimateEdition Then
						_g.DrawString("Ultimate Edition", New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point), New SolidBrush(Color.White), intLeft + 4, intTop + 4)
						If _g.svgMode Then
							_g.FillRectangle(New SolidBrush(Color.FromArgb(192, 255, 255, 0)), New Rectangle(Me.Left, Me.Bottom - 15, 200, 15))
							_g.DrawRectangle(New Pen(Color.Black), New Rectangle(Me.Left, Me.Bottom - 15, 200, 15))
							_g.DrawString("Demo license has a 3 seconds delay", New Font("Arial", 10, FontStyle.Regular, GraphicsUnit.Point), New SolidBrush(Color.Blue), 25, Me.Bottom - 13)
						End If
					Else
						_g.DrawString("Premium Edition", New Font("Arial", 12, FontStyle.Bold, GraphicsUnit.Point), New SolidBrush(Color.White), intLeft + 4, intTop + 4)
					End If
					_g.DrawString("www.chartmaker.example", New Font("Arial", 8, FontStyle.Regular, GraphicsUnit.Point), New SolidBrush(Color.Yellow), intLeft + 4, intTop + 18)
				End If

				' BeforeEndPaint fires before the control is invalidated and AfterPaint after it;
				' neither fires in composite mode.
				RaiseEvent BeforeEndPaint(g)
				Me.Invalidate()
				RaiseEvent AfterPaint(g)
			End If
			Finally
			g.Dispose()
			End Try
		Catch ex As ApplicationException
			' Only ApplicationException is caught and shown; any other exception propagates to the
			' caller, and g is still disposed by the inner Finally.
			MessageBox.Show(ex.ToString)
		End Try
	End Sub
	'Final del refresco del gráfico
	Private Function m_intNumSeries() As Integer
		' Adds up Series.Length across every chart, reading m_Charts with indexes from 1 to Count;
		' with no charts the result is 0.
		m_intNumSeries = 0
		For i As Integer = 1 To m_Charts.Count
			m_intNumSeries += m_Charts.Item(i).Series.Length
		Next
	End Function

	''' <summary>
	''' Flattens the legend entries of all charts into parallel caption and color arrays, in chart
	''' order, using item labels or series labels per chart.
	''' </summary>
	Private Sub m_DrawLegendGetCaptions()
		Dim j As Integer, indInsert As Integer = -1, clrTemporary As Color
		' The arrays start with one slot and indInsert at -1, so the first chart overwrites slot
		' 0; if no chart adds entries, one empty entry remains.
		ReDim m_arrLegendCaptions(0), m_arrLegendColors(0)

		For i As Integer = 1 To m_Charts.Count
			If m_Charts(i).ShowItemsLegend Then
				' Entries are limited to the shorter of the item labels and the first series'
				' point count, so surplus labels are dropped.
				j = Math.Min(UBound(m_Charts(i).ItemsLegend), m_Charts(i).series(0).count - 1)
				ReDim Preserve m_arrLegendCaptions(indInsert + j + 1), m_arrLegendColors(indInsert + j + 1)
				For k As Integer = 0 To j
					indInsert += 1
					m_arrLegendCaptions(indInsert) = m_Charts(i).ItemsLegend(k)
					' Colors are copied only while k is within SeriesColor; later slots keep the
					' default Color, as does the unassigned clrTemporary fallback.
					If k <= UBound(m_Charts(i).seriescolor) Then m_arrLegendColors(indInsert) = If(m_Charts(i).SeriesColor(k), clrTemporary)
				Next
			Else
				' Here the limit is the shorter of the series labels and the number of series.
				j = Math.Min(UBound(m_Charts(i).SeriesLegend), m_Charts(i).Series.length - 1)
				ReDim Preserve m_arrLegendCaptions(indInsert + j + 1), m_arrLegendColors(indInsert + j + 1)
				For k As Integer = 0 To j
					indInsert += 1
					m_arrLegendCaptions(indInsert) = m_Charts(i).SeriesLegend(k)
					m_arrLegendColors(indInsert) = If(m_Charts(i).SeriesColor(k), clrTemporary)
				Next
			End If
		Next
	End Sub

	''' <summary>
	''' Draws a column legend: an optional rounded caption box centred at the top, then one 15-point
	''' swatch and text per entry, 25 points apart.
	''' </summary>
	Private Sub m_DrawLegendVertical(ByVal r As Rectangle)
		If m_lngNumX = 0 Then Exit Sub

		Dim strFormat As New StringFormat
		strFormat.Alignment = StringAlignment.Center : strFormat.LineAlignment = StringAlignment.Center : strFormat.FormatFlags = StringFormatFlags.NoWrap

		Dim fntFont As New Font(m_LegendFont, FontStyle.Bold)
		Dim sz As SizeF = _g.MeasureString(m_strLegendCaption, fntFont)
		sz.Width += 10 : sz.Height += 6
		Dim m_ULmain As New RectangleF(r.Left + 10, r.Top + 5, r.Width - 20, r.Height)

		Dim intSeriesStart As Integer
		If m_strLegendCaption <> "" Then
			Dim rrect As New RoundedRectangle(_g, New RectangleF(m_ULmain.Left + m_ULmain.Width / 2 - sz.Width / 2, m_ULmain.Top - 3, sz.Width, sz.Height), 0.5!)
			rrect.Render(Color.Black, m_LegendBackColor)
			_g.DrawString(m_strLegendCaption, fntFont, New SolidBrush(m_LegendColor), rrect.RECT, strFormat)
			' A caption moves the first entry 30 points down, below the caption box.
			intSeriesStart = r.Top + 30
		Else
			intSeriesStart = r.Top
		End If

		Dim m_Pen As New Pen(Color.Black) : strFormat.Alignment = StringAlignment.Near : strFormat.LineAlignment = StringAlignment.Center
		Try
			For i As Integer = 0 To UBound(m_arrLegendCaptions)
				Dim r2 As New Rectangle(r.Left + 5, intSeriesStart, 15, 15)
				_g.FillRectangle(New SolidBrush(m_arrLegendColors(i)), r2)
				_g.DrawRectangle(m_Pen, r2)

				m_ULmain = New RectangleF(r.Left + 25, intSeriesStart, r.Width, 15)
				_g.DrawString(m_arrLegendCaptions(i), m_LegendFont, New SolidBrush(m_LegendColor), m_ULmain, strFormat)
				intSeriesStart += 25
			Next
		Catch ex As Exception
		End Try
	End Sub

	''' <summary>
	''' Draws a single-row legend centred in r, with every entry given the widest caption's width
	''' plus 30 points.
	''' </summary>
	Private Sub m_DrawLegendHorizontal(ByVal r As Rectangle)
		Dim i As Integer, intRectWidth, intSeriesStart, intTotalWidth As Integer, rc As Rectangle, r2 As RectangleF
		Dim strFormat As StringFormat, sz As New SizeF
		' The maximum width is measured before the early exit, so it is measured even when nothing
		' is drawn.
		intRectWidth = m_intLegendMaxWidth() : Dim fntFont As New Font(m_LegendFont, FontStyle.Bold)
		If m_lngNumX = 0 Then Exit Sub

		If m_strLegendCaption <> "" Then
			sz = _g.MeasureString(m_strLegendCaption, fntFont)
			sz.Width += 10 : sz.Height += 6
			' For example, 3 captions 50 wide with no caption box give 3*80 = 240 points; in a
			' 720-wide r the row starts at 360-120 = 240.
			intTotalWidth = sz.Width + 30 + (m_arrLegendCaptions.Length) * (intRectWidth + 30)
		Else
			intTotalWidth = (m_arrLegendCaptions.Length) * (intRectWidth + 30)
		End If
		strFormat = New StringFormat : strFormat.Alignment = StringAlignment.Center : strFormat.LineAlignment = StringAlignment.Center
		r2 = New RectangleF(r.Left + r.Width / 2 - intTotalWidth / 2, r.Top + 5, intTotalWidth, r.Height)

		If m_strLegendCaption <> "" Then
			Dim rrect As New RoundedRectangle(_g, New RectangleF(r2.Left, r2.Top - 3, sz.Width, sz.Height), 0.5!)
			rrect.Render(Color.Black, m_LegendBackColor)
			_g.DrawString(m_strLegendCaption, fntFont, New SolidBrush(m_LegendColor), New RectangleF(r2.Left, r2.Top - 3, sz.Width, sz.Height), strFormat)
			intSeriesStart = r2.Left + sz.Width + 30
		Else
			intSeriesStart = r2.Left
		End If
		strFormat.Alignment = StringAlignment.Near : strFormat.LineAlignment = StringAlignment.Center
		Try
			For i = 0 To UBound(m_arrLegendCaptions)
				rc = New Rectangle(intSeriesStart, r2.Top, 15, 15)
				_g.FillRectangle(New SolidBrush(m_arrLegendColors(i)), rc)
				_g.DrawRectangle(New Pen(Color.Black), rc)

				' r2 is reused for each entry's text box, keeping the row's top and height while
				' the left edge moves 20 points past the swatch.
				r2 = New RectangleF(intSeriesStart + 20, r2.Top, intRectWidth, r2.Height)
				_g.DrawString(m_arrLegendCaptions(i), m_LegendFont, New SolidBrush(m_LegendColor), r2, strFormat)
				intSeriesStart += (intRectWidth + 30)
			Next
		Catch ex As Exception
		End Try
	End Sub
End Class
