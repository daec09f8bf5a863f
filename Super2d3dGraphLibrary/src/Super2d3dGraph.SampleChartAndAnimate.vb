' Fills the control with a randomly styled sample chart and animates it. SampleChart picks one of
' twenty styles and calls SampleData. It then sets legends, random colors and display options
' while m_blnAutoRefresh is off, and restores that flag before one RefreshChart call. The Animate
' overloads call ValidateParameters. XYZ surface styles (m_lngStyle of 120 or more) are spun
' through a full turn of the Y angle with a redraw per step; other styles go to m_AnimateOne over
' 0 to 100. Option Strict Off lets the Double results of the Rnd expressions convert implicitly to
' the Integer arguments of Color.FromArgb.
Option Strict Off
Option Explicit On

Imports System
Imports System.Drawing

Partial Public Class Super2d3dGraph
    Inherits System.Windows.Forms.UserControl
#Region "Private variables"
#End Region
#Region "Public procedures"
    Public Sub SampleChart(ByVal chartStyleIndex As Integer)
        Dim lngM As Integer
        Dim objColor() As System.Drawing.Color
        Dim lngChartStyleIndex As Integer
        Dim strSeries() As String
        Dim intR As Integer
        Dim intG As Integer
        Dim intB As Integer
        Dim blnOldAutoRefreshState As Boolean
        ' Saves the caller's auto refresh state so the property assignments below run with it off;
        ' it is put back just before the explicit RefreshChart.
        blnOldAutoRefreshState = m_blnAutoRefresh
        m_blnAutoRefresh = False
        If chartStyleIndex < 0 Then
            ' Rnd returns a value in [0, 1), so a negative index picks a random style from 0 to
            ' 19.
            lngChartStyleIndex = Int(Rnd() * 20)
        Else
            ' A non-negative index wraps onto the twenty styles, e.g. 23 Mod 20 = 3 selects the
            ' cylinder style.
            lngChartStyleIndex = chartStyleIndex Mod 20
        End If
        Select Case lngChartStyleIndex
            Case 0
                Me.Style = STYLE2D3D.STYLE2D_ACUM
            Case 1
                Me.Style = STYLE2D3D.STYLE2D_ACUM_FIXED
            Case 2
                Me.Style = STYLE2D3D.STYLE2D_BAR
            Case 3
                Me.Style = STYLE2D3D.STYLE2D_CYLINDER
            Case 4
                Me.Style = STYLE2D3D.STYLE2D_LINE
            Case 5
                Me.Style = STYLE2D3D.STYLE2D_PYRAMID
            Case 6
                Me.Style = STYLE2D3D.STYLE2D_ROUNDED_BAR
            Case 7
                Me.Style = STYLE2D3D.STYLE2D_STACKED_AREA
            Case 8
                Me.Style = STYLE2D3D.STYLE3D_STACKED_BAR
            Case 9
                Me.Style = STYLE2D3D.STYLE3D_SPLINE_STACKED_AREA
            Case 10
                Me.Style = STYLE2D3D.STYLE3D_STACKED_AREA
            Case 11
                Me.Style = STYLE2D3D.STYLE2D_PIE
            Case 12
                Me.Style = STYLE2D3D.STYLE2D_DOUGHNUT
            Case 13
                Me.Style = STYLE2D3D.STYLE2D_SPLINE_AREA
            Case 14
                Me.Style = STYLE2D3D.STYLE3D_STACKED_COLUMN
            Case 15
                Me.Style = STYLE2D3D.STYLE2D_RADAR
            Case 16
                Me.Style = STYLE2D3D.STYLE2D_POINT
            Case 17
                Me.Style = STYLE2D3D.STYLE2D_HORIZONTAL_BAR
            Case 18
                Me.Style = STYLE2D3D.STYLE3D_XYZ_SURFACE
            Case 19
                Me.Style = STYLE2D3D.STYLE3D_XYZ_SURFACE_TRIANGLE
        End Select
        'Sample data
        SampleData()
        'Color
        ReDim strSeries(0 To UBound(m_arrSeries))
        ' Both arrays are sized from m_arrSeries after SampleData has run, giving one legend and
        ' one color per series; an upper bound of 3 gives "Product 0" to "Product 3".
        ReDim objColor(0 To UBound(m_arrSeries))
        For lngM = 0 To UBound(m_arrSeries)
            strSeries(lngM) = "Product " & lngM
            objColor(lngM) = System.Drawing.Color.FromArgb(255, Rnd() * 255, Rnd() * 255, Rnd() * 255)
        Next lngM
        'Labels
        Me.Title = "Random chart"
        Me.SeriesLegend = strSeries
        Me.SeriesColor = objColor
        Me.ItemsLegend = New String() {"Item 1", "Item 2", "Item 3", "Item 4", "Item 5"}
        'Misc
        Me.ValuesLocationStyle = STYLECAPTIONLOCATION.STYLECAPTIONLOCATION_INSIDE
        Me.Calculation = CALCULATION.CALCULATION_AVERAGE_SPLINE
        Me.CastShadows = True
        Me.ShadowSmooth = True
        Me.ShadowOffset = 5
        Me.ShowDataTable = False
        Me.ShowLegend = False
        ' Each channel lies from 190 up to at most 254 after rounding, so the values background is
        ' always pale.
        Me.ValuesBackColor = System.Drawing.Color.FromArgb(255, Rnd() * 64 + 190, Rnd() * 64 + 190, Rnd() * 64 + 190)
        'Colors
        Me.BackStyle = STYLEBACKGROUND.STYLEBACKGROUND_GRADIENT_TUBULAR
        ' Each channel falls between 223 and 255 after rounding, so the tubular gradient
        ' background is light.
        intR = Rnd() * 32 + 223
        intG = Rnd() * 32 + 223
        intB = Rnd() * 32 + 223
        Me.BackColor = System.Drawing.Color.FromArgb(255, intR, intG, intB)
        ' The border is half the background intensity at alpha 128, e.g. red 240 gives 120.
        Me.BorderColor = System.Drawing.Color.FromArgb(128, (intR * 0.5), (intG * 0.5), (intB * 0.5))
        ' Channels from 0 to 64 keep the title dark against the light background.
        Me.TitleColor = System.Drawing.Color.FromArgb(255, Rnd() * 64, Rnd() * 64, Rnd() * 64)
        'Hot spots
        Me.HotSpotsEnabled = True
        m_blnAutoRefresh = blnOldAutoRefreshState
        'Draw
        RefreshChart()
    End Sub
    Public Sub Animate()
        If m_lngStyle >= 120 Then
            ' A 0.1 radian step gives 63 frames, since the loop runs from the current angle up to
            ' 2π above it.
            Animate(0.1)
        Else
            Animate(2)
        End If
    End Sub
    Public Sub Animate(ByVal stepping As Double)
        Dim dblRND As Double
        'Check all is right
        ValidateParameters()
        If m_lngStyle >= 120 Then
            m_AnimateXYZ(stepping)
        Else
            'Animation? No problem...
            dblRND = Rnd()
            ' Rise and wave animations are chosen with equal odds.
            If dblRND <= 0.5 Then
                m_AnimateOne(0, 100, STYLEANIMATION.STYLEANIMATION_RISE, stepping)
            Else
                m_AnimateOne(0, 100, STYLEANIMATION.STYLEANIMATION_WAVE, stepping)
            End If
        End If
    End Sub
    Friend Sub m_AnimateXYZ(ByVal stepping As Double)
        Dim dblAngleOrigin As Double
        Dim dblAngleDesired As Double
        Dim dblStepping As Double
        Dim dblAngle As Double
        'Var init
        dblAngleOrigin = m_XYZ_YAngle
        dblAngleDesired = m_XYZ_YAngle + 2 * Math.PI
        dblStepping = stepping
        'Make me spin
        For dblAngle = dblAngleOrigin To dblAngleDesired Step dblStepping
            ' The angle is left at the last step reached, e.g. 6.2 above the start for a 0.1 step,
            ' not exactly one turn.
            m_XYZ_YAngle = dblAngle
            m_RefreshGraph(True)
            ' Forcing a synchronous repaint makes each frame visible while the loop is still
            ' running.
            Me.Refresh()
        Next dblAngle
    End Sub
    Public Sub Animate(ByVal style As STYLEANIMATION, ByVal stepping As Integer)
        'Check all is right
        ValidateParameters()
        'Animation? No problem...
        m_AnimateOne(0, 100, style, stepping)
    End Sub
#End Region
End Class
