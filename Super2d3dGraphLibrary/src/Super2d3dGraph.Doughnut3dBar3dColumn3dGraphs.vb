' Draws the control's 3D chart types onto the shared Graphics object _g: a layered doughnut, bars
' and columns whose series step back into depth, stacked bars and stacked columns. Each routine
' exits at once when m_lngNumX is 0. Each reads series values and their extremes, ranges and sums
' from fields filled elsewhere. When values or hot spots are on, each routine adds ValueCaption
' objects to m_vcc instead of drawing text itself. Every bar and column routine calls
' m_DrawGrid3d_Start before its first bar and m_DrawGrid3d_Box last; the two-pass bar and column
' routines also call m_DrawGrid3d_End between their negative and positive passes.
Option Explicit On
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Partial Public Class Super2d3dGraph
	Inherits System.Windows.Forms.UserControl
	Implements ICloneable



	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'' 3D Doughnut graph
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private Sub m_DrawDoughnutGraph3d(ByVal r As Rectangle)
		Dim sf As New StringFormat
		Dim sPath As New GraphicsPath
		Dim mobjEnum As System.Collections.IEnumerator
		Dim i As Long
		Dim k As Integer
		Dim intCount As Integer
		Dim sngAngleStart As Single
		Dim sngDegrees As Single
		Dim sngGradangle As Single
		Dim rectTemp As Rectangle
		Dim rectTemp2 As Rectangle
		Dim dblCenterX As Double
		Dim dblCenterY As Double
		Dim dblTemp As Double
		Dim sItemZone As GraphicsPath
		Dim rectHole As Rectangle
		Dim intFromArcX As Integer
		Dim intFromArcY As Integer
		Dim intToArcX As Integer
		Dim intToArcY As Integer
		Dim dblRadians As Double
		Dim dblRadians2 As Double
		Dim dblAngleMiddle As Double
		Dim dblAngleMiddle2 As Double
		Dim strLegend As String
		Dim dbl1 As Double
		Dim iTemp As ValueCaption
		Dim dblAngleDistance As Double
		Dim blnHighlightIsUsed As Boolean

		If m_lngNumX = 0 Then Exit Sub

		' If any item has a non-empty highlight entry, the whole doughnut is shrunk so that slices
		' pushed outward still fit inside the rectangle.
		For i = 0 To UBound(m_arrItemsHighlight)
			If m_arrItemsHighlight(CInt(i)) <> vbNullString Then
				blnHighlightIsUsed = True
				Exit For
			End If
		Next

		' Each ring (one per series) takes m_intDepth pixels of extrusion, so that much height is
		' removed per series; with depth 10 and 3 series the plot loses 30 pixels.
		r = New Rectangle(r.Left, r.Top, r.Width, CInt(r.Height - m_intDepth * m_arrSeries.Length))
		If blnHighlightIsUsed Then
			' The inset is 10% of the smaller side; a 400x300 area gives i = 30, so the rectangle
			' moves in 15 pixels on each side and becomes 370x270.
			i = CLng(Math.Min(r.Width, r.Height) * 0.1)
			r = New Rectangle(CInt(r.Left + i / 2), CInt(r.Top + i / 2), CInt(r.Width - i), CInt(r.Height - i))
		End If
		sf.Alignment = StringAlignment.Center
		sf.LineAlignment = StringAlignment.Center

		' Width of the largest Y value formatted "N" in the values font, used as the expected
		' caption width when fitting captions and offsetting smart-placed ones.
		dblTemp = _g.MeasureString(m_dblSeriesMaxY.ToString("N"), m_ValuesFont).Width

		For intCount = 0 To m_arrSeries.Length - 1

			' Ring rectangle for this series, sized from r.Height so the doughnut is centred
			' horizontally; each later series loses m_sngSlantX in width and m_intDepth in height,
			' shifted by half so it stays centred.
			rectTemp = New Rectangle(CInt(r.Left + r.Width / 2 - r.Height / 2 + m_sngSlantX * intCount / 2), CSng(r.Top + m_sngSlantY / 2 - m_sngSlantY * intCount / 2 + m_sngSlantX * intCount / 2), CSng(r.Height - m_sngSlantX * intCount), CSng(r.Height - m_sngSlantY - m_intDepth * intCount))

			' Layers are drawn from the deepest (k = m_intDepth) up to k = 0, each moved down by k
			' pixels, so the last layer drawn forms the top face over the extrusion.
			For k = m_intDepth To 0 Step -1
				i = 0
				Dim clrfrom As Color
				Dim clrfrom2 As Color
				Dim clrto As Color
				Dim clrto2 As Color
				mobjEnum = m_arrSeries(intCount).GetEnumerator()
				' Every layer restarts the walk at 90 degrees, so all layers place slices at the
				' same angles; each slice spans from sngAngleStart back to sngAngleStart -
				' sngDegrees.
				sngAngleStart = 90

				While mobjEnum.MoveNext()
					' Reset so that a failure before the angle is computed leaves the Catch block
					' advancing the angle by zero.
					sngDegrees = 0
					Try
						If i <= UBound(m_arrSeriesColor) Then
							' Layers within a quarter of m_sngSlantY of the top get a smaller last
							' ramp argument, rising linearly to 0.2; with m_sngSlantY 40 the
							' threshold is 10 and k = 5 gives 0.2 - 0.2 * 5 / 10 = 0.1. Items past
							' the end of m_arrSeriesColor keep the colours last computed.
							If k < m_sngSlantY * 0.25 Then
								Call m_CalculateColorRampFromItem(intCount, i, clrfrom, clrto, clrfrom2, clrto2, False, 0.2 - 0.2 * ((m_sngSlantY * 0.25) - k) / (m_sngSlantY * 0.25))
							Else
								Call m_CalculateColorRampFromItem(intCount, i, clrfrom, clrto, clrfrom2, clrto2, False, 0.2)
							End If
						End If

						' Slice angle is proportional to the value's share of m_dblSeriesRangeSumY
						' for this series; if that is 100, a value of 30 (or -30, since the
						' absolute value is used) spans 108 degrees.
						sngDegrees = CSng(System.Math.Abs(mobjEnum.Current) * 360.0F / m_dblSeriesRangeSumY(intCount))

						sngGradangle = sngAngleStart

						If sngDegrees >= 1 Then
							sPath.Reset()
							sPath.StartFigure()

							' The ring's ellipse is inset by half the slant on each side and moved
							' down by k for the current layer.
							rectTemp2 = New Rectangle(CInt(rectTemp.Left + m_sngSlantX / 2), CInt(rectTemp.Top + k + m_sngSlantY / 2), CInt(rectTemp.Width - m_sngSlantX), CInt(rectTemp.Height - m_sngSlantY))

							If UBound(m_arrItemsHighlight) >= i Then
								If m_arrItemsHighlight(CInt(i)) <> vbNullString Then
									' A highlighted slice is moved outward along its middle angle
									' by 10% of the ellipse size; width 200 at a middle angle of
									' 45 degrees moves it about 14 pixels right and 14 down.
									dblRadians = ((sngAngleStart - sngDegrees / 2) * Math.PI) / 180.0#
									rectTemp2.Offset(CInt(System.Math.Cos(dblRadians) * (rectTemp2.Width * 0.1)), CInt(System.Math.Sin(dblRadians) * (rectTemp2.Height * 0.1)))
								End If
							End If

							sPath.AddArc(rectTemp2, sngGradangle, -sngDegrees)

							rectTemp2 = New Rectangle(CInt(rectTemp.Left + m_sngSlantX / 2), CInt(rectTemp.Top + k + m_sngSlantY / 2), CInt(rectTemp.Width - m_sngSlantX), CInt(rectTemp.Height - m_sngSlantY))

							If UBound(m_arrItemsHighlight) >= i Then
								If m_arrItemsHighlight(CInt(i)) <> vbNullString Then
									dblRadians2 = ((sngAngleStart - sngDegrees / 2) * Math.PI) / 180.0#
									rectTemp2.Offset(CInt(System.Math.Cos(dblRadians2) * (rectTemp2.Width * 0.1)), CInt(System.Math.Sin(dblRadians2) * (rectTemp2.Height * 0.1)))
								End If
							End If

							sItemZone = New GraphicsPath
							' Hole ellipse centred in rectTemp2 and sized to m_intHoleSize percent
							' of it; width 200 with hole size 50 gives a 100-pixel hole starting
							' 50 pixels in.
							rectHole = New Rectangle(CInt(rectTemp2.Left + rectTemp2.Width / 2 - rectTemp2.Width * m_intHoleSize / 200), CInt(rectTemp2.Top + rectTemp2.Height / 2 - rectTemp2.Height * m_intHoleSize / 200), CInt(rectTemp2.Width * m_intHoleSize / 100), CInt(rectTemp2.Height * m_intHoleSize / 100))
							sItemZone.AddArc(rectHole, sngGradangle - sngDegrees, sngDegrees)
							If sItemZone.PointCount > 0 Then
								intFromArcX = CInt(sItemZone.PathPoints(0).X)
								intFromArcY = CInt(sItemZone.PathPoints(0).Y)
								intToArcX = CInt(sItemZone.PathPoints(sItemZone.PointCount - 1).X)
								intToArcY = CInt(sItemZone.PathPoints(sItemZone.PointCount - 1).Y)
							Else
								intFromArcX = 0
								intFromArcY = 0
								intToArcX = 0
								intToArcY = 0
							End If


							sItemZone.AddArc(rectTemp2, sngGradangle, -sngDegrees)
							sItemZone.CloseFigure()

							' Lower layers are filled with the second colour pair and the top
							' layer with the first.
							If k > 0 Then
								Using br As New LinearGradientBrush(rectTemp2, clrfrom2, clrto2, LinearGradientMode.Vertical)
									_g.FillPath(br, sItemZone)
								End Using
							Else
								Using br As New LinearGradientBrush(rectTemp2, clrfrom, clrto, LinearGradientMode.Vertical)
									_g.FillPath(br, sItemZone)
								End Using
							End If

							' Captions come only from the top layer, so each slice is registered
							' once; when m_intDepth is 0 the top layer equals m_intDepth and no
							' captions are made.
							If k <> m_intDepth AndAlso k = 0 AndAlso (m_blnShowValues Or m_blnHotSpots) Then

								' These two cosines are the horizontal positions of the slice's
								' two edges on the outer ellipse, measured from its centre.
								dblCenterX = Math.Cos(sngAngleStart * Math.PI / 180.0F) * (rectTemp.Width / 2)

								dblAngleDistance = Math.Cos((sngAngleStart - sngDegrees) * Math.PI / 180.0F) * (rectTemp.Width / 2)
								' Horizontal span between the x projections at sngAngleStart and
								' sngAngleStart - sngDegrees on the outer ellipse. It is compared
								' with the value text width.
								dblAngleDistance = Math.Abs((Math.Max(dblAngleDistance, dblCenterX) - Math.Min(dblAngleDistance, dblCenterX)))
								' Caption anchor: the slice's middle angle projected onto the
								' ellipse grown by 10 pixels, still relative to the ellipse
								' centre.
								dblAngleMiddle = Math.Cos((sngAngleStart - sngDegrees / 2) * Math.PI / 180.0F)
								dblCenterX = (dblAngleMiddle * ((rectTemp2.Width / 2) + 10))
								dblAngleMiddle2 = Math.Sin((sngAngleStart - sngDegrees / 2) * Math.PI / 180.0F)
								dblCenterY = (dblAngleMiddle2 * ((rectTemp2.Height / 2) + 10))

								If UBound(m_arrItemsLegend) >= i Then
									strLegend = m_arrItemsLegend(CInt(i))
								Else
									' Items without a legend entry get a 1-based name, so the
									' third item becomes "Item 3".
									strLegend = "Item " & CStr(i + 1)
								End If

								' The percentage is taken against the total of the series whose
								' ring is being drawn.
								dbl1 = Math.Abs(mobjEnum.Current) / m_dblSeriesRangeSumY(intCount)
								strLegend = strLegend & " (" & dbl1.ToString("p") & ")"

								iTemp = Nothing

								' INSIDE puts the caption at 70% of the radius when the slice is
								' wider than the measured text, otherwise just outside the ring.
								' DEFAULT uses 90% and passes the direction cosine and sine.
								' SMART_PLACEMENT moves the text past the ring by the text width,
								' on the right when the middle point lies right of centre and on
								' the left otherwise, passing 1 or -1 for the side.
								Select Case m_ValuesLocationStyle
									Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
										If dblAngleDistance > dblTemp Then
											iTemp = New ValueCaption(0, CInt(i), dblCenterX * 0.7 + rectTemp2.Left + rectTemp2.Width / 2, dblCenterY * 0.7 + rectTemp2.Top + rectTemp2.Height / 2, strLegend, CSng(sngDegrees), dblCenterX * 0.7 + rectTemp2.Left + rectTemp2.Width / 2, dblCenterY * 0.7 + rectTemp2.Top + rectTemp2.Height / 2, 0, 0)
										Else
											iTemp = New ValueCaption(0, CInt(i), dblCenterX + rectTemp2.Left + rectTemp2.Width / 2, dblCenterY + rectTemp2.Top + rectTemp2.Height / 2, strLegend, CSng(sngDegrees), dblCenterX * 0.9 + rectTemp2.Left + rectTemp2.Width / 2, dblCenterY * 0.9 + rectTemp2.Top + rectTemp2.Height / 2, 0, 0)
										End If

									Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_DEFAULT
										iTemp = New ValueCaption(0, CInt(i), dblCenterX * 0.9 + rectTemp2.Left + rectTemp2.Width / 2, dblCenterY * 0.9 + rectTemp2.Top + rectTemp2.Height / 2, strLegend, CSng(sngDegrees), dblCenterX * 0.9 + rectTemp2.Left + rectTemp2.Width / 2, dblCenterY * 0.9 + rectTemp2.Top + rectTemp2.Height / 2, dblAngleMiddle, dblAngleMiddle2)

									Case STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_SMART_PLACEMENT
										If dblCenterX > 0 Then
											iTemp = New ValueCaption(0, CInt(i), rectTemp2.Left + rectTemp2.Width + dblTemp, dblCenterY * 0.8 + rectTemp2.Top + rectTemp2.Height / 2, strLegend, CSng(sngDegrees), dblCenterX * 0.8 + rectTemp2.Left + rectTemp2.Width / 2, dblCenterY * 0.8 + rectTemp2.Top + rectTemp2.Height / 2, 0, 1)
										Else
											iTemp = New ValueCaption(0, CInt(i), rectTemp2.Left - dblTemp, dblCenterY * 0.8 + rectTemp2.Top + rectTemp2.Height / 2, strLegend, CSng(sngDegrees), dblCenterX * 0.8 + rectTemp2.Left + rectTemp2.Width / 2, dblCenterY * 0.8 + rectTemp2.Top + rectTemp2.Height / 2, 0, -1)

										End If
								End Select

								' The filled segment path is attached so the caption covers the
								' slice's area as well as its text point.
								iTemp.AddZonePath(sItemZone)

								m_vcc.AddCaption(iTemp)
							End If

						End If

						sngAngleStart -= sngDegrees

						i += 1

					Catch ex As Exception
						' Any failure inside the slice still advances the angle and index, so
						' later slices keep their positions and colours.
						sngAngleStart -= sngDegrees
						i += 1
					End Try

				End While
			Next
		Next

	End Sub


	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'' 3d bar graph
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private Sub m_DrawBarGraph3D(ByVal r As Rectangle)
		Dim clrBase1 As Color
		Dim clrBase2 As Color
		Dim clrBase3 As Color
		Dim clrBase4 As Color

		Dim mobjEnum As System.Collections.IEnumerator
		Dim intSeries As Integer
		Dim intHeight As Long
		Dim intTop As Long
		Dim intCount As Integer
		Dim intSeriesCount As Integer
		Dim intBarWidth As Long
		Dim intX As Long
		Dim intY As Long
		Dim sngSlantX As Double
		Dim sngSlantY As Double
		Dim i As Long
		Dim intCounterZeroHit As Integer
		Dim rectTemp As RectangleF
		Dim sf As New StringFormat

		Dim c As Rectangle3dRenderer

		If m_lngNumX = 0 Then Exit Sub
		intSeriesCount = UBound(m_arrSeries)

		' Each X slot is the plot width less the total slant, split evenly; 430 pixels with slant
		' 30 and 4 points gives 100-pixel slots.
		intBarWidth = CLng((r.Width - m_sngSlantX) / m_lngNumX)

		' The total slant is shared among the series, so each series sits one step further into
		' depth; slant 30 with 3 series gives 10 per step.
		sngSlantX = m_sngSlantX / (intSeriesCount + 1)
		sngSlantY = m_sngSlantY / (intSeriesCount + 1)

		m_DrawGrid3d_Start(r, intBarWidth, True)


		sf.Alignment = StringAlignment.Center
		sf.FormatFlags = StringFormatFlags.NoWrap

		intCounterZeroHit = 0
		' Two passes: pass 0 draws only negative bars, then the grid end is drawn, then pass 1
		' draws zero and positive bars over it.
		Do While intCounterZeroHit < 2

			' Series are drawn back to front, so series 0, which is lowest and leftmost, ends up
			' in front.
			For intSeries = intSeriesCount To 0 Step -1
				intX = CLng(r.Left + m_sngSlantX)
				' Series s is moved left by (count - s + 1) slant steps from r.Left + m_sngSlantX;
				' with 3 series and slant 30, series 2 starts at r.Left + 20 and series 0 at
				' r.Left.
				intX -= ((intSeriesCount - intSeries + 1) * m_sngSlantX) / (intSeriesCount + 1)

				' Baseline for the value zero, lifted from the bottom by m_dblSeriesMiddleYAcum's
				' share of the usable height, then lowered per series by its depth step.
				intY = CLng(r.Bottom - m_sngSlantY - m_dblSeriesMiddleYAcum / m_dblSeriesRangeYAcum * (r.Height - m_sngSlantY))
				intY = CLng(intY + ((intSeriesCount - intSeries + 1) * m_sngSlantY / (intSeriesCount + 1)))

				intCount = 0
				' Bars read the accumulated series and the Acum statistics, not the raw series.
				mobjEnum = m_arrSeriesAcum(intSeries).GetEnumerator()

				While mobjEnum.MoveNext()
					Try
						If mobjEnum.Current IsNot Nothing Then

							Call m_CalculateColorRampFromItem(intSeries, intCount, clrBase1, clrBase2, clrBase4, clrBase3, False, 0.2)

							' Height above the baseline in pixels; with min -10, range 50, middle
							' 10 and usable height 200, a value of 30 gives 160 - 40 = 120 and a
							' value of -10 gives -40.
							intHeight = CLng(((mobjEnum.Current - m_dblSeriesMinYAcum) / m_dblSeriesRangeYAcum) * (r.Height - m_sngSlantY) - (m_dblSeriesMiddleYAcum / m_dblSeriesRangeYAcum) * (r.Height - m_sngSlantY))

							' A zero value becomes a 1-pixel bar, drawn in the positive pass.
							If intHeight = 0 Then
								intHeight = 1
							End If

							If (intHeight < 0 And intCounterZeroHit = 0) Or (intHeight >= 0 And intCounterZeroHit > 0) Then

								'Draw zero line end negative region FIRST
								If intHeight < 0 Then
									' Negative bars hang down from the baseline with the two
									' colours swapped.
									rectTemp = New RectangleF(intX, intY, intBarWidth, -intHeight)
									c = New Rectangle3dRenderer(_g, rectTemp, CSng(sngSlantX), CSng(sngSlantY), r, clrBase2, clrBase1)
								Else
									'draw above the zero line SECOND
									rectTemp = New RectangleF(intX, intY - intHeight, intBarWidth, intHeight)
									c = New Rectangle3dRenderer(_g, rectTemp, CSng(sngSlantX), CSng(sngSlantY), r, clrBase1, clrBase2)
								End If
								If m_blnShowValues Or m_blnHotSpots Then
									If intHeight < 0 Then
										' Negative captions go 10 pixels below the bar's lower
										' end, positive ones 10 pixels above its top.
										m_vcc.AddCaption(New ValueCaption(intSeries, intCount, rectTemp.Left + rectTemp.Width / 2, rectTemp.Top - intHeight + 10, CDbl(CSng(mobjEnum.Current))))

									Else
										m_vcc.AddCaption(New ValueCaption(intSeries, intCount, rectTemp.Left + rectTemp.Width / 2, rectTemp.Top - 10, CDbl(CSng(mobjEnum.Current))))
									End If
								End If
							End If
						End If

					Catch ex As Exception

					End Try
					' Position and index advance even for Nothing entries or a failing one, so bars
					' stay aligned to their X slot.
					intCount += 1
					intX += intBarWidth
				End While
			Next
			intCounterZeroHit += 1
			' The grid end is drawn exactly once, after the negative bars and before the positive
			' ones.
			If intCounterZeroHit = 1 Then m_DrawGrid3d_End(r)
		Loop


		m_DrawGrid3d_Box(r)
	End Sub

	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	''  stacked 3d bar graph
	'''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private Sub m_DrawStackedBarGraph3D(ByVal r As Rectangle)
		Dim clrBase1 As Color
		Dim clrBase2 As Color
		Dim clrBase3 As Color
		Dim clrBase4 As Color

		Dim intSeries As Integer
		Dim intCount As Integer
		Dim intSeriesCount As Integer
		Dim intX As Integer
		Dim sngSlantX As Double
		Dim sngSlantY As Double
		Dim dblBarWidth As Double
		Dim dblDiffHeight As Double
		Dim dblHeight As Double
		Dim dblTop As Double
		Dim dblLeft As Double
		Dim dblValue As Double
		Dim rectTemp As RectangleF
		Dim sf As New StringFormat
		Dim c As Rectangle3dRenderer

		If m_lngNumX = 0 Then Exit Sub

		intSeriesCount = UBound(m_arrSeries)

		' Stacked bars fill the whole X slot and use the full slant, since every series shares one
		' stack.
		dblBarWidth = (r.Width - m_sngSlantX) / m_lngNumX

		sngSlantX = m_sngSlantX
		sngSlantY = m_sngSlantY

		m_DrawGrid3d_Start(r, dblBarWidth, True)

		sf.Alignment = StringAlignment.Center
		sf.FormatFlags = StringFormatFlags.NoWrap

		' For each X slot the stack starts at the bottom and dblDiffHeight climbs by each drawn
		' piece.
		dblTop = r.Bottom
		dblLeft = r.Left

		For intX = 0 To CInt(m_lngNumX - 1)
			dblDiffHeight = dblTop

			For intSeries = 0 To intSeriesCount
				Try
					' Empty cells add no height; any exception for a cell is swallowed and that
					' cell adds no height either.
					If m_arrSeries(intSeries)(intX) IsNot Nothing Then
						Call m_CalculateColorRampFromItem(intSeries, intX, clrBase1, clrBase2, clrBase4, clrBase3, False, 0.2)

						dblValue = CDbl(m_arrSeries(intSeries)(intX))

						' Piece height is the value's share of m_dblSeriesMaxYAcum, taken as a
						' magnitude, so negative values also stack upward; with max 100 and usable
						' height 200, values 20 and 30 give pieces of 40 and 60 pixels, the second
						' spanning from r.Bottom - 100 to r.Bottom - 40.
						dblHeight = Math.Abs((dblValue / m_dblSeriesMaxYAcum) * (r.Height - m_sngSlantY))

						If dblHeight = 0 Then
							dblHeight = 1
						End If

						rectTemp = New RectangleF(CSng(dblLeft), CSng(dblDiffHeight - dblHeight), CSng(dblBarWidth), CSng(dblHeight))

						c = New Rectangle3dRenderer(_g, rectTemp, CSng(sngSlantX), CSng(sngSlantY), r, clrBase1, clrBase2)

						If m_blnShowValues Or m_blnHotSpots Then
							If dblHeight < 0 Then
								m_vcc.AddCaption(New ValueCaption(intSeries, intX, rectTemp.Left + rectTemp.Width / 2, rectTemp.Top - dblHeight + 10, CStr(dblValue.ToString(m_strValuesFormat)), rectTemp.Left + rectTemp.Width / 2, rectTemp.Top - dblHeight))
							Else
								m_vcc.AddCaption(New ValueCaption(intSeries, intX, rectTemp.Left + rectTemp.Width / 2, rectTemp.Top - 10, CStr(dblValue.ToString(m_strValuesFormat)), rectTemp.Left + rectTemp.Width / 2, rectTemp.Top))
							End If
						End If

						dblDiffHeight -= dblHeight
					End If
				Catch ex As Exception

				End Try
			Next
			dblLeft += dblBarWidth
		Next
		m_DrawGrid3d_Box(r)
	End Sub


	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'' stacked 3d column graph
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private Sub m_DrawStackedColumnGraph3D(ByVal r As Rectangle)
		Dim clrBase1 As Color
		Dim clrBase2 As Color
		Dim clrBase3 As Color
		Dim clrBase4 As Color

		Dim dblBarThickness As Double
		Dim intSeries As Integer
		Dim intCount As Integer
		Dim intSeriesCount As Integer
		Dim sngSlantX As Double
		Dim sngSlantY As Double
		Dim dblBarWidth As Double
		Dim dblDiffHeight As Double
		Dim dblHeight As Double
		Dim dblTop As Double
		Dim dblLeft As Double
		Dim dblValue As Double
		Dim arrAccumulated() As Double
		Dim rectTemp As RectangleF
		Dim sf As New StringFormat
		Dim c As Rectangle3dRenderer

		If m_lngNumX = 0 Then Exit Sub

		intSeriesCount = UBound(m_arrSeries)

		dblBarWidth = (r.Width - m_sngSlantX) / m_lngNumX
		' Columns use a thickness computed from the slot width rather than the full slot.
		dblBarThickness = m_sngCalcThickness(dblBarWidth)

		sngSlantX = m_sngSlantX
		sngSlantY = m_sngSlantY

		m_DrawGrid3d_Start(r, dblBarWidth, True)

		sf.Alignment = StringAlignment.Center
		sf.FormatFlags = StringFormatFlags.NoWrap

		ReDim arrAccumulated(CInt(m_lngNumX))

		dblTop = r.Bottom
		' Each column is centred in its slot: slot width 100 with thickness 60 starts 20 pixels
		' in.
		dblLeft = r.Left + dblBarWidth / 2 - dblBarThickness / 2

		For intCount = 0 To CInt(m_lngNumX - 1)

			dblDiffHeight = dblTop

			For intSeries = 0 To intSeriesCount
				Try
					If m_arrSeries(intSeries)(intCount) IsNot Nothing Then
						Call m_CalculateColorRampFromItem(intSeries, intCount, clrBase1, clrBase2, clrBase4, clrBase3, False, 0.2)

						dblValue = CDbl(m_arrSeries(intSeries)(intCount))

						dblHeight = Math.Abs((dblValue / m_dblSeriesMaxYAcum) * (r.Height - m_sngSlantY))

						If dblHeight = 0 Then
							dblHeight = 1
						End If

						rectTemp = New RectangleF(CSng(dblLeft), CSng(dblDiffHeight - dblHeight), CSng(dblBarThickness), CSng(dblHeight))

						c = New Rectangle3dRenderer(_g, rectTemp, CSng(sngSlantX), CSng(sngSlantY), r, clrBase1, clrBase2)

						If m_blnShowValues Or m_blnHotSpots Then
							If dblHeight < 0 Then
								m_vcc.AddCaption(New ValueCaption(intSeries, intCount, rectTemp.Left + rectTemp.Width / 2, rectTemp.Top - dblHeight + 10, CStr(dblValue.ToString(m_strValuesFormat)), rectTemp.Left + rectTemp.Width / 2, rectTemp.Top - dblHeight))
							Else
								m_vcc.AddCaption(New ValueCaption(intSeries, intCount, rectTemp.Left + rectTemp.Width / 2, rectTemp.Top - 10, CStr(dblValue.ToString(m_strValuesFormat)), rectTemp.Left + rectTemp.Width / 2, rectTemp.Top))
							End If
						End If

						' The next series in this slot is stacked directly on top of this piece.
						dblDiffHeight -= dblHeight
					End If
				Catch ex As Exception

				End Try
			Next
			dblLeft += dblBarWidth

		Next
		m_DrawGrid3d_Box(r)

	End Sub


	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	'' 3d column graph
	''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
	Private Sub m_DrawColumnGraph3D(ByVal r As Rectangle)
		Dim clrBase1 As Color
		Dim clrBase2 As Color
		Dim clrBase3 As Color
		Dim clrBase4 As Color


		Dim dblBarThickness As Double
		Dim mobjEnum As System.Collections.IEnumerator
		Dim intSeries As Integer
		Dim lngHeight As Long
		Dim lngTop As Long
		Dim intLeftBase As Integer
		Dim intTopBase As Integer
		Dim intCount As Integer
		Dim intSeriesCount As Integer
		Dim dblBarWidth As Double
		Dim dblX As Double
		Dim sngSlantX As Double
		Dim sngSlantY As Double
		Dim i As Long
		Dim intCounterZeroHit As Integer
		Dim rectTemp As RectangleF
		Dim sf As New StringFormat
		Dim c As Rectangle3dRenderer

		If m_lngNumX = 0 Then Exit Sub

		intSeriesCount = UBound(m_arrSeries)

		' Same slot and thickness as the stacked columns, but the slant is split per series as in
		' the 3D bar graph.
		dblBarWidth = (r.Width - m_sngSlantX) / m_lngNumX
		dblBarThickness = m_sngCalcThickness(dblBarWidth)

		sngSlantX = m_sngSlantX / (intSeriesCount + 1)
		sngSlantY = m_sngSlantY / (intSeriesCount + 1)

		m_DrawGrid3d_Start(r, dblBarWidth, False)

		sf.Alignment = StringAlignment.Center
		sf.FormatFlags = StringFormatFlags.NoWrap

		intCounterZeroHit = 0
		Do While intCounterZeroHit < 2
			For intSeries = intSeriesCount To 0 Step -1

				' Series s is moved right by s slant steps from the centred slot position, so
				' later series appear further back; with a 10-pixel step, series 2 starts 20
				' pixels right of series 0.
				dblX = r.Left + dblBarWidth / 2 - dblBarThickness / 2
				dblX += (intSeriesCount * sngSlantX)
				dblX -= ((intSeriesCount - intSeries) * sngSlantX)

				' Zero baseline from the raw series statistics (m_dblSeriesMiddleY,
				' m_dblSeriesRangeY), lowered by this series' depth step as in the bar graph.
				lngTop = CLng(r.Bottom - m_sngSlantY - m_dblSeriesMiddleY / m_dblSeriesRangeY * (r.Height - m_sngSlantY))
				lngTop = CLng(lngTop + ((intSeriesCount - intSeries + 1) * m_sngSlantY / (intSeriesCount + 1)))

				intCount = 0
				mobjEnum = m_arrSeries(intSeries).GetEnumerator()

				While mobjEnum.MoveNext()
					Try
						If mobjEnum.Current IsNot Nothing Then
							Call m_CalculateColorRampFromItem(intSeries, intCount, clrBase1, clrBase2, clrBase4, clrBase3, False, 0.2)

							' Unlike the bar graphs, a zero value is not raised to 1 pixel, so it
							' is drawn with zero height in the positive pass.
							lngHeight = CLng(((mobjEnum.Current - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height - m_sngSlantY) - (m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height - m_sngSlantY))

							If (lngHeight < 0 And intCounterZeroHit = 0) Or (lngHeight >= 0 And intCounterZeroHit > 0) Then

								'Draw zero line end negative region FIRST
								If lngHeight < 0 Then
									rectTemp = New RectangleF(CSng(dblX), CSng(lngTop), CSng(dblBarThickness), CSng(-lngHeight))
									c = New Rectangle3dRenderer(_g, rectTemp, CSng(sngSlantX), CSng(sngSlantY), r, clrBase2, clrBase1)
								Else
									'draw above the zero line SECOND
									rectTemp = New RectangleF(CSng(dblX), CSng(lngTop - lngHeight), CSng(dblBarThickness), CSng(lngHeight))
									c = New Rectangle3dRenderer(_g, rectTemp, CSng(sngSlantX), CSng(sngSlantY), r, clrBase1, clrBase2)
								End If

								If m_blnShowValues Or m_blnHotSpots Then
									If lngHeight < 0 Then
										m_vcc.AddCaption(New ValueCaption(intSeries, intCount, rectTemp.Left + rectTemp.Width / 2, rectTemp.Top - lngHeight + 10, CDbl(CSng(mobjEnum.Current))))
									Else
										m_vcc.AddCaption(New ValueCaption(intSeries, intCount, rectTemp.Left + rectTemp.Width / 2, rectTemp.Top - 10, CDbl(CSng(mobjEnum.Current))))
									End If
								End If
							End If
						End If

					Catch ex As Exception

					End Try
					intCount += 1
					' The X position advances even for empty or failing entries, so each column
					' stays in its own slot.
					dblX += dblBarWidth
				End While
			Next
			intCounterZeroHit += 1
			If intCounterZeroHit = 1 Then
				m_DrawGrid3d_End(r)
			End If
		Loop
		m_DrawGrid3d_Box(r)
	End Sub

End Class
