' Animates the chart by overwriting the live series data with interpolated values and redrawing
' once per frame. The routine first snapshots every point into local lists. Then, for each
' percentage step, it rebuilds each point from a per-style baseline toward its saved value. In
' rise mode all points move together; in wave mode the change sweeps across the point positions
' from the first point onward. After each frame it may run extra layout work for bar-like styles,
' redraws the graph and pumps the message queue, and at the end the snapshot lists become the
' series arrays again.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.ComponentModel.Design
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Partial Public Class Super2D3dGraph
    Inherits System.Windows.Forms.UserControl

#Region "Private Methods"
#Region "Animation Methods"
    ''' <summary>
    ''' intStart and intEnd are percentages of completion, where 100 reproduces the saved data, and
    ''' intStep is the For step, so a positive step with intStart above intEnd draws no frame. A
    ''' style other than rise or wave skips every frame and only swaps the snapshot back in.
    ''' </summary>
    Private Sub mAnimateOne(ByVal intStart As Integer, ByVal intEnd As Integer, ByVal style As STYLEANIMATION, ByVal intStep As Integer)
        Dim f0 As Single
        Dim f1 As Single
        Dim sng As Single
        Dim i0 As Integer
        Dim i1 As Integer
        Dim inti As Integer
        Dim j As Integer
        Dim int_pos As Integer
        Dim aSeries() As ArrayList
        Dim aSeriesAcum() As ArrayList
        Dim i6 As Integer
        f0 = m_sngSlantX 'X
        f1 = m_sngSlantY 'Y
        ' The snapshot arrays are sized from the live arrays, and the copy loop indexes
        ' m_arrSeriesAcum with the bounds of m_arrSeries, so both must hold at least the same
        ' number of series and points.
        ReDim aSeries(UBound(m_arrSeries))
        ReDim aSeriesAcum(UBound(m_arrSeriesAcum))
        For i0 = 0 To UBound(m_arrSeries)
            aSeries(i0) = New ArrayList
            aSeriesAcum(i0) = New ArrayList
            For i1 = 0 To m_arrSeries(i0).Count - 1 '(i1) series por punto
                Select Case m_lngStyle
                    ' Multi-valued styles store each point as an array, so a fresh Double array is
                    ' built here; the animation writes below then cannot alter the saved values.
                    Case STYLE2D3D.STYLE2D_HIGHLOW, STYLE2D3D.STYLE2D_SCATTER
                        'hb: x,y
                        aSeries(i0).Add(New Double() {CType(CType(m_arrSeries(i0)(i1), Object)(0), Double), CType(CType(m_arrSeries(i0)(i1), Object)(1), Double)})
                    Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_BUBBLE
                        'hbc,bbbl: x,y,w|z
                        aSeries(i0).Add(New Double() {CType(CType(m_arrSeries(i0)(i1), Object)(0), Double), CType(CType(m_arrSeries(i0)(i1), Object)(1), Double), CType(CType(m_arrSeries(i0)(i1), Object)(2), Double)})
                    Case STYLE2D3D.STYLE2D_CANDLESTICK
                        'candlestick: x,apertura,minimo,maximo
                        aSeries(i0).Add(New Double() {CType(CType(m_arrSeries(i0)(i1), Object)(0), Double), CType(CType(m_arrSeries(i0)(i1), Object)(1), Double), CType(CType(m_arrSeries(i0)(i1), Object)(2), Double), CType(CType(m_arrSeries(i0)(i1), Object)(3), Double)})
                    ' Single-valued styles copy the value itself, and only these styles fill the
                    ' accumulated snapshot; for the other styles the aSeriesAcum lists stay empty.
                    Case Else
                        aSeries(i0).Add(m_arrSeries(i0)(i1))
                        aSeriesAcum(i0).Add(m_arrSeriesAcum(i0)(i1))
                End Select
            Next
        Next
        ' Rise: every point moves by the same percentage i6 in each frame, following value = base
        ' + i6 * (saved - base) / 100, with a base that depends on the style.
        If style = STYLEANIMATION.STYLEANIMATION_RISE Then
            For i6 = intStart To intEnd Step intStep
                'graficar
                For i0 = 0 To CInt(m_arrSeries.Length - 1)
                    For i1 = 0 To m_arrSeries(i0).Count - 1
                        Select Case m_lngStyle
                            Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_BUBBLE
                                ' Only the third field moves: it grows from the first field toward
                                ' its saved value, so a first field of 2, a saved third field of
                                ' 10 and i6 of 50 give 6.
                                m_arrSeries(i0)(i1) = New Double() {CType(CType(aSeries(i0)(i1), Object)(0), Double), CType(CType(aSeries(i0)(i1), Object)(1), Double), CType(CType(aSeries(i0)(i1), Object)(2), Double)}
                                CType(m_arrSeries(i0)(i1), Object)(2) = CType(aSeries(i0)(i1), Object)(0) + (((i6 * (CType(aSeries(i0)(i1), Object)(2) - CType(aSeries(i0)(i1), Object)(0))) / 100))
                            Case STYLE2D3D.STYLE2D_SCATTER
                                m_arrSeries(i0)(i1) = New Double() {CType(CType(aSeries(i0)(i1), Object)(0), Double), CType(CType(aSeries(i0)(i1), Object)(1), Double)}
                                ' Points slide outward from the series centre, so at i6 = 0 every
                                ' point sits on (m_dblSeriesMiddleX, m_dblSeriesMiddleY).
                                CType(m_arrSeries(i0)(i1), Object)(0) = m_dblSeriesMiddleX + ((i6 * (CType(aSeries(i0)(i1), Object)(0) - m_dblSeriesMiddleX)) / 100)
                                CType(m_arrSeries(i0)(i1), Object)(1) = m_dblSeriesMiddleY + ((i6 * (CType(aSeries(i0)(i1), Object)(1) - m_dblSeriesMiddleY)) / 100)
                            Case STYLE2D3D.STYLE2D_HIGHLOW
                                m_arrSeries(i0)(i1) = New Double() {CType(CType(aSeries(i0)(i1), Object)(0), Double), CType(CType(aSeries(i0)(i1), Object)(1), Double)}
                                ' Both fields start at the series minimum and rise toward their
                                ' saved values together.
                                CType(m_arrSeries(i0)(i1), Object)(0) = m_dblSeriesMinY + ((i6 * (CType(aSeries(i0)(i1), Object)(0) - m_dblSeriesMinY)) / 100)
                                CType(m_arrSeries(i0)(i1), Object)(1) = m_dblSeriesMinY + ((i6 * (CType(aSeries(i0)(i1), Object)(1) - m_dblSeriesMinY)) / 100)
                            Case STYLE2D3D.STYLE2D_CANDLESTICK
                                m_arrSeries(i0)(i1) = New Double() {CType(CType(aSeries(i0)(i1), Object)(0), Double), CType(CType(aSeries(i0)(i1), Object)(1), Double), CType(CType(aSeries(i0)(i1), Object)(2), Double), CType(CType(aSeries(i0)(i1), Object)(3), Double)}
                                ' Only the fourth field (the maximum, per the comment above) grows
                                ' from the third field (the minimum) toward its saved value.
                                CType(m_arrSeries(i0)(i1), Object)(3) = CType(aSeries(i0)(i1), Object)(2) + (((i6 * (CType(aSeries(i0)(i1), Object)(3) - CType(aSeries(i0)(i1), Object)(2))) / 100))
                            Case Else
                                ' With a non-negative minimum, values rise from that minimum: a
                                ' minimum of 10, a saved value of 50 and i6 of 25 give 20. With a
                                ' negative minimum, values scale from zero instead, so -40 at 25
                                ' percent becomes -10.
                                If m_dblSeriesMinY >= 0 Then
                                    m_arrSeries(i0)(i1) = m_dblSeriesMinY + ((i6 * (aSeries(i0)(i1) - m_dblSeriesMinY)) / 100)
                                    m_arrSeriesAcum(i0)(i1) = m_dblSeriesMinYAcum + ((i6 * (aSeriesAcum(i0)(i1) - m_dblSeriesMinYAcum)) / 100)
                                Else
                                    m_arrSeries(i0)(i1) = ((i6 * aSeries(i0)(i1)) / 100)
                                    m_arrSeriesAcum(i0)(i1) = ((i6 * aSeriesAcum(i0)(i1)) / 100)
                                End If
                        End Select
                    Next
                Next
                ' Only these bar-like styles get m_DoCalcAdditional, and it runs after each
                ' frame's values have been written.
                If m_lngStyle = STYLE2D3D.STYLE2D_BAR Or _
                        m_lngStyle = STYLE2D3D.STYLE2D_POINT Or _
                    m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or _
                        m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID Or _
                        m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER Or _
                        m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR Or _
                        m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Then
                    m_DoCalcAdditional()
                End If
                m_RefreshGraph(True)
                ' DoEvents lets the redrawn frame paint and lets input be handled before the next
                ' step begins.
                Application.DoEvents()
            Next
        ElseIf style = STYLEANIMATION.STYLEANIMATION_WAVE Then
            ' Wave: the percentage inti is spread over m_lngNumX point positions, and sng counts
            ' how many positions are complete, including a fractional part.
            For inti = intStart To intEnd Step intStep
                sng = (m_lngNumX * inti) / 100
                j = CInt(Math.Floor(sng))
                ' The point count comes from the first series, so every series must have at least
                ' that many points.
                For i0 = 0 To CInt(m_arrSeries(0).Count - 1)
                    ' Points before position j are drawn at full value, points after it at zero,
                    ' and point j at the fractional part. For example, m_lngNumX of 10 and inti of
                    ' 35 give sng of 3.5, so points 0 to 2 are full, point 3 is at 50 and the rest
                    ' are at 0.
                    If i0 > j Then
                        int_pos = 0
                    ElseIf i0 < j Then
                        int_pos = 100
                    Else
                        int_pos = CInt((sng - j) * 100.0)
                    End If
                    ' The loop roles are swapped here: i1 is the series and i0 is the point. The
                    ' per-style formulas match rise mode but use int_pos as the percentage.
                    For i1 = 0 To m_arrSeries.Length - 1
                        Select Case m_lngStyle
                            Case STYLE2D3D.STYLE2D_HIGHLOWCLOSE, STYLE2D3D.STYLE2D_BUBBLE
                                m_arrSeries(i1)(i0) = New Double() {CType(CType(aSeries(i1)(i0), Object)(0), Double), CType(CType(aSeries(i1)(i0), Object)(1), Double), CType(CType(aSeries(i1)(i0), Object)(2), Double)}
                                CType(m_arrSeries(i1)(i0), Object)(2) = CType(aSeries(i1)(i0), Object)(0) + (((int_pos * (CType(aSeries(i1)(i0), Object)(2) - CType(aSeries(i1)(i0), Object)(0))) / 100))
                            Case STYLE2D3D.STYLE2D_SCATTER
                                m_arrSeries(i1)(i0) = New Double() {CType(CType(aSeries(i1)(i0), Object)(0), Double), CType(CType(aSeries(i1)(i0), Object)(1), Double)}
                                CType(m_arrSeries(i1)(i0), Object)(0) = m_dblSeriesMiddleX + ((int_pos * (CType(aSeries(i1)(i0), Object)(0) - m_dblSeriesMiddleX)) / 100)
                                CType(m_arrSeries(i1)(i0), Object)(1) = m_dblSeriesMiddleY + ((int_pos * (CType(aSeries(i1)(i0), Object)(1) - m_dblSeriesMiddleY)) / 100)
                            Case STYLE2D3D.STYLE2D_HIGHLOW
                                m_arrSeries(i1)(i0) = New Double() {CType(CType(aSeries(i1)(i0), Object)(0), Double), CType(CType(aSeries(i1)(i0), Object)(1), Double)}
                                CType(m_arrSeries(i1)(i0), Object)(0) = m_dblSeriesMinY + ((int_pos * (CType(aSeries(i1)(i0), Object)(0) - m_dblSeriesMinY)) / 100)
                                CType(m_arrSeries(i1)(i0), Object)(1) = m_dblSeriesMinY + ((int_pos * (CType(aSeries(i1)(i0), Object)(1) - m_dblSeriesMinY)) / 100)
                            Case STYLE2D3D.STYLE2D_CANDLESTICK
                                m_arrSeries(i1)(i0) = New Double() {CType(CType(aSeries(i1)(i0), Object)(0), Double), CType(CType(aSeries(i1)(i0), Object)(1), Double), CType(CType(aSeries(i1)(i0), Object)(2), Double), CType(CType(aSeries(i1)(i0), Object)(3), Double)}
                                CType(m_arrSeries(i1)(i0), Object)(3) = CType(aSeries(i1)(i0), Object)(2) + (((int_pos * (CType(aSeries(i1)(i0), Object)(3) - CType(aSeries(i1)(i0), Object)(2))) / 100))
                            Case Else
                                If m_dblSeriesMinY >= 0 Then
                                    m_arrSeries(i1)(i0) = m_dblSeriesMinY + ((int_pos * (aSeries(i1)(i0) - m_dblSeriesMinY)) / 100)
                                    m_arrSeriesAcum(i1)(i0) = m_dblSeriesMinYAcum + ((int_pos * (aSeriesAcum(i1)(i0) - m_dblSeriesMinYAcum)) / 100)
                                Else
                                    m_arrSeries(i1)(i0) = ((int_pos * aSeries(i1)(i0)) / 100)
                                    m_arrSeriesAcum(i1)(i0) = ((int_pos * aSeriesAcum(i1)(i0)) / 100)
                                End If
                        End Select
                    Next
                Next
                If m_lngStyle = STYLE2D3D.STYLE2D_BAR Or _
                        m_lngStyle = STYLE2D3D.STYLE2D_POINT Or _
                    m_lngStyle = STYLE2D3D.STYLE2D_PICTURES Or _
                        m_lngStyle = STYLE2D3D.STYLE2D_PYRAMID Or _
                        m_lngStyle = STYLE2D3D.STYLE2D_CYLINDER Or _
                        m_lngStyle = STYLE2D3D.STYLE2D_ROUNDED_BAR Or _
                        m_lngStyle = STYLE2D3D.STYLE2D_HORIZONTAL_BAR Then
                    m_DoCalcAdditional()
                End If
                'graficar
                m_RefreshGraph(True)
                Application.DoEvents()
            Next
        End If
        ' Reassigning the snapshots leaves the series holding the saved values and replaces
        ' whatever the last frame wrote, whether or not that frame reached 100.
        m_arrSeries = aSeries
        m_arrSeriesAcum = aSeriesAcum
    End Sub
#End Region
#End Region

End Class
