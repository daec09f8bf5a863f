' Animates the chart from its current series data to a target data set, one frame at a time, and
' then commits the target. It first snapshots every current point into a per-series start list,
' copying each value into a fresh array whose shape depends on the chart style. Each frame then
' linearly interpolates every point between that snapshot and the target, writes the result back
' into m_arrSeries, recalculates, redraws and pumps the message loop. The animating flag is raised
' before the frames and cleared only after the target has been assigned through Series.
#Region "Imports"
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
#End Region

Partial Public Class Super2d3dGraph
	Inherits System.Windows.Forms.UserControl
	Implements ICloneable

#Region "Animate Functions"
	''' <summary>
	''' Function for animations between two series.
	''' </summary>
	Private Sub m_AnimateTo(ByVal style As STYLEANIMATION, ByVal intStep As Double, ByVal targetSeriesData As ArrayList())
		Dim x As Integer
		Dim y As Integer
		Dim c As Double
		Dim sngSlantX As Double
		Dim sngSlantY As Double
		sngSlantX = m_sngSlantX
		sngSlantY = m_sngSlantY
		' Clears the caption and flags the control as animating for the whole run of frames.
		m_caption = Nothing
		m_blnAnimating = True
		' Start snapshots, one list per series. Each frame interpolates from these, not from the
		' values it overwrote in m_arrSeries, so rounding errors do not build up from frame to
		' frame.
		Dim ArrayListInicio(UBound(m_arrSeries)) As ArrayList
		Dim ArrayListInicioAcum(UBound(m_arrSeriesAcum)) As ArrayList

		For x = 0 To UBound(m_arrSeries)
			'Representado la en ArrayList
			ArrayListInicio(x) = New ArrayList
			ArrayListInicioAcum(x) = New ArrayList
			' Each point is copied into a new array rather than kept by reference, because the
			' frame loops replace m_arrSeries(x)(y) and still need the starting values.
			For y = 0 To m_arrSeries(x).Count - 1
				Select Case m_lngStyle
					Case STYLE2D3D.STYLE2D_HIGHLOW, STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_XY_LINE
						ArrayListInicio(x).Add(New Double() {CDbl(m_arrSeries(x)(y)(0)), CDbl(m_arrSeries(x)(y)(1))})
					Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV
						ArrayListInicio(x).Add(New Double() {CDbl(m_arrSeries(x)(y)(0)), CDbl(m_arrSeries(x)(y)(1)), CDbl(m_arrSeries(x)(y)(2))})
					Case STYLE2D3D.STYLE2D_CANDLESTICK
						ArrayListInicio(x).Add(New Double() {CDbl(m_arrSeries(x)(y)(0)), CDbl(m_arrSeries(x)(y)(1)), CDbl(m_arrSeries(x)(y)(2)), CDbl(m_arrSeries(x)(y)(3))})
					Case STYLE2D3D.STYLE2D_GANTT
						' Gantt points keep two dates and a third value, stored as Object. The
						' frame loops interpolate the dates through their Ticks.
						ArrayListInicio(x).Add(New Object() {m_arrSeries(x)(y)(0), m_arrSeries(x)(y)(1), m_arrSeries(x)(y)(2)})
					Case STYLE2D3D.STYLE2D_GAUGE
						ArrayListInicio(x).Add(m_arrSeries(x)(y))
					Case Else
						If m_lngStyle >= 120 Then
							ArrayListInicio(x).Add(New Double() {CDbl(m_arrSeries(x)(y)(0)), CDbl(m_arrSeries(x)(y)(1)), CDbl(m_arrSeries(x)(y)(2))})
						Else
							' Plain values are stored as they are. The accumulated snapshot is
							' filled only in this branch, so only these styles have their
							' accumulated values animated.
							ArrayListInicio(x).Add(m_arrSeries(x)(y))
							ArrayListInicioAcum(x).Add(m_arrSeriesAcum(x)(y))
						End If
				End Select
			Next
		Next
		' Any exception in a frame ends the animation early, but the code after End Try still
		' assigns the target, so the chart always finishes on the final data.
		Try
			Select Case style
				Case STYLEANIMATION.STYLEANIMATION_RISE

					' c is the percentage complete. For example, intStep 25 gives frames at 0, 25,
					' 50, 75 and 100. If 100 is not a multiple of the step, the last frame stops
					' short and the final Series assignment supplies the end state.
					For c = 0 To 100 Step intStep
						For x = 0 To m_arrSeries.Length - 1
							For y = 0 To m_arrSeries(x).Count - 1
								Select Case m_lngStyle
									Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV
										' Each field is start + (target - start) * c / 100. For
										' example, start 10, target 30 and c = 25 give 10 + 20 *
										' 25 / 100 = 15.
										m_arrSeries(x)(y) = New Double() {ArrayListInicio(x)(y)(0) + _
										(((targetSeriesData(x)(y)(0) - ArrayListInicio(x)(y)(0)) * c) / 100), _
										ArrayListInicio(x)(y)(1) + (((targetSeriesData(x)(y)(1) - ArrayListInicio(x)(y)(1)) * c) / 100), _
										ArrayListInicio(x)(y)(2) + (((targetSeriesData(x)(y)(2) - ArrayListInicio(x)(y)(2)) * c) / 100)}
									Case STYLE2D3D.STYLE2D_HIGHLOW, STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_XY_LINE
										m_arrSeries(x)(y) = New Double() {ArrayListInicio(x)(y)(0) + _
										(((targetSeriesData(x)(y)(0) - ArrayListInicio(x)(y)(0)) * c) / 100), ArrayListInicio(x)(y)(1) + _
										(((targetSeriesData(x)(y)(1) - ArrayListInicio(x)(y)(1)) * c) / 100)}
									Case STYLE2D3D.STYLE2D_CANDLESTICK
										m_arrSeries(x)(y) = New Double() {ArrayListInicio(x)(y)(0) + _
										(((targetSeriesData(x)(y)(0) - ArrayListInicio(x)(y)(0)) * c) / 100), _
										ArrayListInicio(x)(y)(1) + (((targetSeriesData(x)(y)(1) - ArrayListInicio(x)(y)(1)) * c) / 100), _
										ArrayListInicio(x)(y)(2) + (((targetSeriesData(x)(y)(2) - ArrayListInicio(x)(y)(2)) * c) / 100), _
										ArrayListInicio(x)(y)(3) + (((targetSeriesData(x)(y)(3) - ArrayListInicio(x)(y)(3)) * c) / 100)}
									Case STYLE2D3D.STYLE2D_GANTT
										' Dates are blended by converting their Ticks difference
										' to a Long and building a new DateTime. The third field
										' uses the same linear formula as the numeric styles.
										m_arrSeries(x)(y) = New Object() {New DateTime(CLng(CDate(ArrayListInicio(x)(y)(0)).Ticks + ((CDate(targetSeriesData(x)(y)(0)).Ticks - CDate(ArrayListInicio(x)(y)(0)).Ticks) * c) / 100)), _
										New DateTime(CLng(CDate(ArrayListInicio(x)(y)(1)).Ticks + ((CDate(targetSeriesData(x)(y)(1)).Ticks - CDate(ArrayListInicio(x)(y)(1)).Ticks) * c) / 100)), _
										ArrayListInicio(x)(y)(2) + (((targetSeriesData(x)(y)(2) - ArrayListInicio(x)(y)(2)) * c) / 100)}
									Case Else
										If m_lngStyle >= 120 Then
											m_arrSeries(x)(y) = New Double() {ArrayListInicio(x)(y)(0) + _
																				(((targetSeriesData(x)(y)(0) - ArrayListInicio(x)(y)(0)) * c) / 100), _
																				ArrayListInicio(x)(y)(1) + (((targetSeriesData(x)(y)(1) - ArrayListInicio(x)(y)(1)) * c) / 100), _
																				ArrayListInicio(x)(y)(2) + (((targetSeriesData(x)(y)(2) - ArrayListInicio(x)(y)(2)) * c) / 100)}
										Else
											' These operands are Objects, so the arithmetic is
											' late-bound. A Nothing start entry stays Nothing in
											' both arrays, which keeps gaps in the data as gaps.
											If (Not ArrayListInicio(x)(y) Is Nothing) Then
												m_arrSeries(x)(y) = (ArrayListInicio(x)(y) + (((targetSeriesData(x)(y) - ArrayListInicio(x)(y)) * c) / 100))
												' The accumulated value moves from its own snapshot
												' toward the same target value used for the plain
												' series.
												m_arrSeriesAcum(x)(y) = (ArrayListInicioAcum(x)(y) + (((targetSeriesData(x)(y) - ArrayListInicioAcum(x)(y)) * c) / 100))
											Else
												m_arrSeries(x)(y) = Nothing
												m_arrSeriesAcum(x)(y) = Nothing
											End If
										End If
								End Select
							Next
						Next
						' The computed values must be marked stale before m_DoCalc runs, otherwise
						' the redraw could use the previous frame's figures.
						m_blnComputedDoublesValid = False
						m_DoCalc()
						' Only these bar-like styles need the extra calculation pass before
						' drawing.
						If m_lngStyle = STYLE2D3D.STYLE2D_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_POINT Or _
							m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID Or m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER Or m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Then
							m_DoCalcAdditional()
						End If
						m_RefreshGraph(True)
						' Lets the form repaint and handle input between frames, because the whole
						' animation runs synchronously on the calling thread.
						System.Windows.Forms.Application.DoEvents()
					Next


				' The wave sweeps across the category index, so points on the left reach the
				' target before points on the right begin to move.
				Case STYLEANIMATION.STYLEANIMATION_WAVE
					Dim nG As Double
					Dim nP As Integer
					Dim nCap As Integer
					Dim x1 As Double

					For x1 = 0 To 100 Step intStep
						' nG is the position of the wave front in categories. For example,
						' m_lngNumX = 4 and x1 = 60 give nG = 2.4 and nP = 2.
						nG = ((CDbl(m_lngNumX) * x1) / 100)
						nP = CInt(Math.Floor(nG))
						For y = 0 To m_arrSeries(0).Count - 1
							' With nG = 2.4, points 0 and 1 are at 100 percent, point 3 is at 0,
							' and point 2, the point at the front, is partway through.
							If y > nP Then
								nCap = 0
							ElseIf y < nP Then
								nCap = 100
							Else
								' The fractional part sets this point's progress; 2.4 - 2 gives 40
								' percent. nCap is an Integer, so the progress is rounded to whole
								' percentages.
								nCap = CInt(((nG - nP) * 100))
							End If
							' Within a frame, every series gets the same progress at a given
							' category, so the wave moves across all series together.
							For x = 0 To m_arrSeries.Length - 1
								Select Case m_lngStyle
									Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_BUBBLE, STYLE2D3D.STYLE2D_XY_SPLINE_DEV
										m_arrSeries(x)(y) = New Double() {ArrayListInicio(x)(y)(0) + _
										(((targetSeriesData(x)(y)(0) - ArrayListInicio(x)(y)(0)) * nCap) / 100), _
										ArrayListInicio(x)(y)(1) + (((targetSeriesData(x)(y)(1) - ArrayListInicio(x)(y)(1)) * nCap) / 100), _
										ArrayListInicio(x)(y)(2) + (((targetSeriesData(x)(y)(2) - ArrayListInicio(x)(y)(2)) * nCap) / 100)}
									Case STYLE2D3D.STYLE2D_HIGHLOW, STYLE2D3D.STYLE2D_XY, STYLE2D3D.STYLE2D_XY_SPLINE, STYLE2D3D.STYLE2D_XY_LINE
										m_arrSeries(x)(y) = New Double() {ArrayListInicio(x)(y)(0) + _
										(((targetSeriesData(x)(y)(0) - ArrayListInicio(x)(y)(0)) * nCap) / 100), ArrayListInicio(x)(y)(1) + _
										(((targetSeriesData(x)(y)(1) - ArrayListInicio(x)(y)(1)) * nCap) / 100)}
									Case STYLE2D3D.STYLE2D_CANDLESTICK
										m_arrSeries(x)(y) = New Double() {ArrayListInicio(x)(y)(0) + _
										(((targetSeriesData(x)(y)(0) - ArrayListInicio(x)(y)(0)) * nCap) / 100), _
										ArrayListInicio(x)(y)(1) + (((targetSeriesData(x)(y)(1) - ArrayListInicio(x)(y)(1)) * nCap) / 100), _
										ArrayListInicio(x)(y)(2) + (((targetSeriesData(x)(y)(2) - ArrayListInicio(x)(y)(2)) * nCap) / 100), _
										ArrayListInicio(x)(y)(3) + (((targetSeriesData(x)(y)(3) - ArrayListInicio(x)(y)(3)) * nCap) / 100)}
									Case STYLE2D3D.STYLE2D_GANTT
										m_arrSeries(x)(y) = New Object() {New DateTime(CLng(CDate(ArrayListInicio(x)(y)(0)).Ticks + ((CDate(targetSeriesData(x)(y)(0)).Ticks - CDate(ArrayListInicio(x)(y)(0)).Ticks) * nCap) / 100)), _
										New DateTime(CLng(CDate(ArrayListInicio(x)(y)(1)).Ticks + ((CDate(targetSeriesData(x)(y)(1)).Ticks - CDate(ArrayListInicio(x)(y)(1)).Ticks) * nCap) / 100)), _
										ArrayListInicio(x)(y)(2) + (((targetSeriesData(x)(y)(2) - ArrayListInicio(x)(y)(2)) * nCap) / 100)}
									Case Else
										If m_lngStyle >= 120 Then
											m_arrSeries(x)(y) = New Double() {ArrayListInicio(x)(y)(0) + _
																		(((targetSeriesData(x)(y)(0) - ArrayListInicio(x)(y)(0)) * nCap) / 100), _
																		ArrayListInicio(x)(y)(1) + (((targetSeriesData(x)(y)(1) - ArrayListInicio(x)(y)(1)) * nCap) / 100), _
																		ArrayListInicio(x)(y)(2) + (((targetSeriesData(x)(y)(2) - ArrayListInicio(x)(y)(2)) * nCap) / 100)}
										Else
											If (Not ArrayListInicio(x)(y) Is Nothing) Then
												m_arrSeries(x)(y) = (ArrayListInicio(x)(y) + (((targetSeriesData(x)(y) - ArrayListInicio(x)(y)) * nCap) / 100))
												m_arrSeriesAcum(x)(y) = (ArrayListInicioAcum(x)(y) + (((targetSeriesData(x)(y) - ArrayListInicioAcum(x)(y)) * nCap) / 100))
											Else
												m_arrSeries(x)(y) = Nothing
												m_arrSeriesAcum(x)(y) = Nothing
											End If
										End If
								End Select
							Next
						Next
						' Each frame finishes with the same invalidate, recalculate and redraw
						' sequence as the rise animation.
						m_blnComputedDoublesValid = False
						m_DoCalc()
						If m_lngStyle = STYLE2D3D.STYLE2D_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_POINT Or _
							m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID Or m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER Or m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR Or m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Then
							m_DoCalcAdditional()
						End If
						m_RefreshGraph(True)
						System.Windows.Forms.Application.DoEvents()
					Next
			End Select


		Catch ex As Exception
		End Try
		' Assigning through the Series property commits the exact target data, whatever frame the
		' loop stopped at.
		Series = targetSeriesData
		' The animating flag is cleared before the final redraw, so this redraw is done in the
		' normal, non-animating state.
		m_blnAnimating = False
		m_RefreshGraph(True)
	End Sub
#End Region

End Class
