' Paints the 3D cylinder, bar, stacked bar, stacked column, column and line charts onto the shared
' graphics object _g, and redraws the control when the mouse moves or the control is resized. Each
' draw routine takes the plot rectangle and returns at once when m_lngNumX is zero. Otherwise it
' splits the width left after the 3D slant into m_lngNumX slots and calls m_DrawGrid3d_Start. It
' then draws the shapes with renderer objects, calls m_DrawGrid3d_End (the stacked charts skip
' this) and m_DrawGrid3d_Box, and finally writes the X-axis labels. When values or hot spots are
' enabled, every shape drawn also adds a ValueCaption to m_vcc, and the MouseMove handler
' hit-tests that collection to show or clear the floating m_caption. The series arrays, their
' minimum, range and zero-level fields, and the slant and thickness settings are all read from
' fields of the class and must be set before a draw routine runs.
Option Explicit On
Imports System.Drawing
Imports System.Drawing.Drawing2D

Partial Public Class Super2D3dGraph
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Draws each value of m_arrSeriesAcum as a cylinder, one row of slots per series, with the
    ''' rows stepped diagonally by a share of the slant so they recede into depth. Series are
    ''' painted from the highest index down to 0, so series 0, the front row, is painted last and
    ''' covers the rows behind it.
    ''' </summary>
    Private Sub m_DrawCylinderGraph3D(ByVal r As Rectangle)

        'R is the rectangle enclosing the objects
        Dim l_dblHeigth As Long
        Dim l_dblSeriesHeigth As Long
        Dim l_intNumberOfSeries As Long
        Dim l_lngThickness As Single
        Dim l_svdValue As Object
        Dim l_sngOffsetY As Single
        Dim l_dblWidth As Long
        Dim l_sngX As Long
        Dim l_rctAux As RectangleF
        Dim l_rctText As RectangleF
        Dim l_sngColor As Color
        Dim l_sngColorLight As Color
        Dim l_sngColorDark As Color
        Dim l_sngColor2 As Color
        Dim l_intSerie As Long
        Dim l_intDrawing As Integer
        Dim l_lngDrawing As Long
        Dim l_strValue As String
        Dim l_Format As New StringFormat

        ' With no X values there are no slots, and the slot-width division below would divide by
        ' zero.
        If m_lngNumX = 0 Then
            Exit Sub
        End If

        ' UBound gives the last index, not the count, so the number of series is this value plus
        ' one; that is why the divisors below use (l_intNumberOfSeries + 1).
        l_intNumberOfSeries = UBound(m_arrSeries)

        'Width calculation
        l_dblWidth = (r.Width - m_sngSlantX) / m_lngNumX

        ' The slot width above is stored in a Long, so it is rounded to whole pixels: r.Width 420,
        ' m_sngSlantX 20 and 4 values give 100 pixels per slot.
        l_lngThickness = m_intThickness
        ' Each series row gets an equal share of the vertical slant, so all rows together span
        ' exactly m_sngSlantY.
        l_sngOffsetY = m_sngSlantY / (l_intNumberOfSeries + 1)

        'The height rectangle is the same compared to others
        'because we are calculating percentages

        m_DrawGrid3d_Start(r, l_dblWidth, True)

        l_Format.Alignment = StringAlignment.Center
        l_Format.FormatFlags = StringFormatFlags.NoWrap

        ' Two passes over all series: pass 0 draws only the shapes below the zero line and pass 1
        ' only those at or above it. m_DrawGrid3d_End runs between them, so whatever it paints
        ' lies over the negative shapes and under the positive ones.
        l_intDrawing = 0
        Do While l_intDrawing < 2
            ' Back to front: the deepest series is drawn first and series 0 last.
            For l_intSerie = l_intNumberOfSeries To 0 Step -1

                ' The row start begins at the far edge of the slant and then steps back left by
                ' slantX/(count) per row. Series 0 lands exactly on r.Left; with two series and
                ' m_sngSlantX 20, series 1 starts at r.Left+10.
                l_sngX = r.Left + m_sngSlantX

                'Offset to give 3d appearance
                l_sngX = l_sngX - (l_intNumberOfSeries - l_intSerie + 1) * m_sngSlantX / (l_intNumberOfSeries + 1)

                ' Pixel row of the zero level, where m_dblSeriesMiddleYAcum/m_dblSeriesRangeYAcum
                ' is its fraction of the usable height. The next line pushes front rows lower:
                ' series 0 gets the whole m_sngSlantY and the last series only slantY/count.
                ' Bottom 300, Height 200, slant 20, middle 25 and range 100 give 300-20-45 = 235,
                ' so series 0 sits at 255.
                l_dblHeigth = r.Bottom - m_sngSlantY - ((m_dblSeriesMiddleYAcum / m_dblSeriesRangeYAcum) * (r.Height - m_sngSlantY))
                'Offset to give 3d appearance
                l_dblHeigth = l_dblHeigth + (l_intNumberOfSeries - l_intSerie + 1) * m_sngSlantY / (l_intNumberOfSeries + 1)

                ' Computes this series' colour ramp into the four colour variables.
                m_CalculateColorRamp(l_intSerie, l_sngColorLight, l_sngColor, l_sngColorDark, l_sngColor2, False)


                ' One slot per value, in order; l_svdValue is an Object, so the arithmetic below
                ' is late-bound.
                For Each l_svdValue In m_arrSeriesAcum(l_intSerie)
                    ' Any exception for a value, for instance late-bound arithmetic on a
                    ' non-numeric item or CLng overflowing on a huge or non-finite ratio, is
                    ' swallowed by the empty Catch, and that value is skipped.
                    Try
                        ' Height in pixels relative to the zero line: the value's fraction of the
                        ' range minus the zero level's fraction, times the usable height, rounded
                        ' by CLng. With min 0, middle 0, range 100 and usable height 180, a value
                        ' of 50 gives 90; values below the zero level come out negative.
                        l_dblSeriesHeigth = CLng((((l_svdValue - m_dblSeriesMinYAcum) / m_dblSeriesRangeYAcum) * (r.Height - m_sngSlantY)) - ((m_dblSeriesMiddleYAcum / m_dblSeriesRangeYAcum) * (r.Height - m_sngSlantY)))

                        ' A zero height is raised to one pixel, so the value still gets a visible
                        ' shape and a caption, both in pass 1.
                        If l_dblSeriesHeigth = 0 Then
                            l_dblSeriesHeigth = 1
                        End If


                        ' VB binds And before Or, so this reads (negative and pass 0) or
                        ' (non-negative and a later pass); each shape is drawn in exactly one
                        ' pass.
                        If l_dblSeriesHeigth < 0 And l_intDrawing = 0 Or (l_dblSeriesHeigth >= 0 And l_intDrawing > 0) Then

                            ' Negative shapes hang down from the baseline with the height made
                            ' positive. Positive shapes have their top at baseline minus height,
                            ' so their bottom rests on the baseline.
                            If l_dblSeriesHeigth < 0 Then
                                l_rctAux = New RectangleF(CSng(l_sngX), l_dblHeigth, l_dblWidth, -l_dblSeriesHeigth)
                                With l_rctAux
                                    ' Only the construction matters here; the instance is not
                                    ' referenced again.
                                    Dim cyuner As New Cylinder3dRenderer(_g, l_rctAux, l_lngThickness, l_sngOffsetY, m_arrSeriesColor(l_intSerie))
                                End With

                            Else
                                l_rctAux = New RectangleF(l_sngX, l_dblHeigth - l_dblSeriesHeigth, l_dblWidth, l_dblSeriesHeigth)
                                With l_rctAux
                                    Dim cyuner2 As New Cylinder3dRenderer(_g, l_rctAux, l_lngThickness, l_sngOffsetY, m_arrSeriesColor(l_intSerie))
                                End With

                            End If

                            ' Captions are collected when hot spots are on even if values are
                            ' hidden, because the MouseMove handler hit-tests m_vcc.
                            If m_blnShowValues Or m_blnHotSpots = True Then
                                If l_dblSeriesHeigth < 0 Then
                                    ' For a negative shape, Top minus the negative height is its
                                    ' bottom edge, so the caption sits 10 pixels below it; for a
                                    ' positive one, 10 pixels above its top.
                                    m_vcc.AddCaption(New ValueCaption(CInt(l_rctAux.Left + l_rctAux.Width / 2), CInt(l_rctAux.Top - l_dblSeriesHeigth + 10), CStr(l_svdValue)))
                                Else
                                    m_vcc.AddCaption(New ValueCaption(CInt(l_rctAux.Left + l_rctAux.Width / 2), CInt(l_rctAux.Top - 10), CStr(l_svdValue)))
                                End If
                            End If

                        End If

                    Catch ex As Exception
                        '            'Division by zero
                        '            'Let point go to Zero
                    End Try

                    ' The slot advances even when the Try block failed, so a skipped value leaves
                    ' a gap instead of shifting the later values left.
                    l_sngX = l_sngX + l_dblWidth

                Next

            Next

            l_intDrawing = l_intDrawing + 1
            ' The grid is finished only after the first pass, between the negative and positive
            ' shapes.
            If l_intDrawing = 1 Then
                m_DrawGrid3d_End(r)
            End If
        Loop

        ' The box is drawn after every shape, so it is painted over them.
        m_DrawGrid3d_Box(r)

        l_Format.FormatFlags = StringFormatFlags.NoWrap
        l_Format.Alignment = StringAlignment.Center
        If m_blnXAxis Then
            ' Labels stop at whichever runs out first, legend entries or X slots, so a legend of a
            ' different length never indexes past either.
            For l_lngDrawing = 0 To System.Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                ' Each label box is one slot wide and 250 pixels tall, starts 10 pixels below the
                ' plot, and is aligned to the slot's left edge without the slant offset.
                l_rctText = New RectangleF(r.Left + l_lngDrawing * l_dblWidth, r.Bottom + 10, l_dblWidth, 250)
                If m_blnXAxisLabelsRotated Then
                    ' For rotated labels the origin moves to the box's left edge, half a slot
                    ' width down, and turns 45 degrees counterclockwise on screen; the box is then
                    ' rebuilt at the new origin.
                    _g.TranslateTransform(l_rctText.Left, l_rctText.Top + l_rctText.Width / 2)
                    _g.RotateTransform(-45)
                    l_rctText = New RectangleF(0, 0, l_rctText.Width, l_rctText.Height)
                End If
                _g.DrawString(m_arrItemsLegend(l_lngDrawing), m_XAxisValuesFont, Brushes.Black, l_rctText, l_Format)
                ' Resetting after every label returns _g to the identity transform so rotations
                ' never accumulate; any transform set on _g before this routine is cleared as
                ' well.
                _g.ResetTransform()
            Next l_lngDrawing
        End If

    End Sub

    ''' <summary>
    ''' Uses the same two-pass, back-to-front layout over m_arrSeriesAcum as the cylinder chart, but
    ''' draws each value as a Rectangle3dRenderer box whose depth is each series' share of both
    ''' slants.
    ''' </summary>
    Private Sub m_DrawBarGraph3D(ByVal r As Rectangle)

        'r is the rectangle enclosing the drawing
        Dim l_lngHeigth As Long
        Dim l_lngTextSizeHalf As Long
        Dim l_lngSeriesHeigth As Long
        Dim l_dblWidth As Long
        Dim l_intNumberOfSeries As Long
        Dim l_sngOffsetX As Single
        Dim l_sngOffsetY As Single
        Dim l_lngX As Long
        Dim l_rct As Rectangle
        Dim l_rctText As RectangleF
        Dim l_sngColor As Color
        Dim l_sngColorLight As Color
        Dim l_sngColorDark As Color
        Dim l_sngColor2 As Color
        Dim l_lngDrawing As Long
        Dim l_intSerie As Long
        Dim l_svdValue As Object
        Dim l_rcAux As RectangleF
        Dim l_strValue As String
        Dim l_Format As New StringFormat

        ' No X values means no slots and a division by zero in the width below.
        If m_lngNumX = 0 Then
            Exit Sub
        End If

        l_intNumberOfSeries = UBound(m_arrSeries)

        'Width calculation
        l_dblWidth = CLng((r.Width - m_sngSlantX) / m_lngNumX)

        ' Each series row gets an equal share of both slants, so the rows together span the full
        ' slant; a slant of 30 with 3 series gives 10 per row.
        l_sngOffsetX = m_sngSlantX / (l_intNumberOfSeries + 1)
        l_sngOffsetY = m_sngSlantY / (l_intNumberOfSeries + 1)

        'The height rectangle is the same compared to others
        'because we are calculating percentages

        m_DrawGrid3d_Start(r, l_dblWidth, True)

        l_Format.Alignment = StringAlignment.Center
        l_Format.FormatFlags = StringFormatFlags.NoWrap

        l_lngDrawing = 0
        ' Pass 0 draws the negative boxes, then m_DrawGrid3d_End runs, then pass 1 draws the boxes
        ' at or above zero.
        Do While l_lngDrawing < 2
            For l_intSerie = l_intNumberOfSeries To 0 Step -1

                ' Series 0 starts at r.Left, and each deeper row starts further right by one
                ' per-series slant share.
                l_lngX = r.Left + m_sngSlantX

                'Offset to give 3d appearance
                l_lngX = l_lngX - (l_intNumberOfSeries - l_intSerie + 1) * m_sngSlantX / (l_intNumberOfSeries + 1)

                'Calculate the zero of the axis
                'This is the same for all the bars
                'However the width is variable
                'm_dblSeriesMiddleYAcum is the zero of the bar

                l_lngHeigth = r.Bottom - m_sngSlantY - ((m_dblSeriesMiddleYAcum / m_dblSeriesRangeYAcum) * (r.Height - m_sngSlantY))
                'Offset to give 3d appearance
                l_lngHeigth = l_lngHeigth + (l_intNumberOfSeries - l_intSerie + 1) * m_sngSlantY / (l_intNumberOfSeries + 1)

                m_CalculateColorRamp(l_intSerie, l_sngColorLight, l_sngColor, l_sngColorDark, l_sngColor2, False)


                For Each l_svdValue In m_arrSeriesAcum(l_intSerie)
                    Try
                        ' Same zero-relative height as the cylinder chart: with min 0, middle 0,
                        ' range 100 and usable height 180, a value of 50 gives 90 pixels.
                        l_lngSeriesHeigth = CLng((((l_svdValue - m_dblSeriesMinYAcum) / m_dblSeriesRangeYAcum) * (r.Height - m_sngSlantY)) - ((m_dblSeriesMiddleYAcum / m_dblSeriesRangeYAcum) * (r.Height - m_sngSlantY)))

                        ' A one-pixel minimum keeps values exactly at the zero line visible and
                        ' captioned in pass 1.
                        If l_lngSeriesHeigth = 0 Then
                            l_lngSeriesHeigth = 1
                        End If

                        If l_lngSeriesHeigth < 0 And l_lngDrawing = 0 Or (l_lngSeriesHeigth >= 0 And l_lngDrawing > 0) Then

                            ' Negative boxes pass the two colours in the opposite order from
                            ' positive ones, so the renderer's two colour arguments trade places
                            ' below the zero line.
                            If l_lngSeriesHeigth < 0 Then
                                l_rcAux = New RectangleF(CSng(l_lngX), l_lngHeigth, l_dblWidth, -l_lngSeriesHeigth)
                                With l_rcAux
                                    Dim Rectangle3dRenderer As New Rectangle3dRenderer(_g, l_rcAux, l_sngOffsetX, l_sngOffsetY, r, l_sngColor, l_sngColorLight)
                                End With

                            Else
                                l_rcAux = New RectangleF(l_lngX, l_lngHeigth - l_lngSeriesHeigth, l_dblWidth, l_lngSeriesHeigth)
                                With l_rcAux
                                    Dim Rectangle3dRenderer As New Rectangle3dRenderer(_g, l_rcAux, l_sngOffsetX, l_sngOffsetY, r, l_sngColorLight, l_sngColor)
                                End With

                            End If

                            ' Captions are kept for hot-spot hit testing even when values are not
                            ' shown.
                            If m_blnShowValues Or m_blnHotSpots = True Then
                                If l_lngSeriesHeigth < 0 Then
                                    m_vcc.AddCaption(New ValueCaption(CInt(l_rcAux.Left + l_rcAux.Width / 2), CInt(l_rcAux.Top - l_lngSeriesHeigth + 10), CStr(l_svdValue)))
                                Else
                                    m_vcc.AddCaption(New ValueCaption(CInt(l_rcAux.Left + l_rcAux.Width / 2), CInt(l_rcAux.Top - 10), CStr(l_svdValue)))
                                End If
                            End If

                        End If

                    Catch ex As Exception
                        '            'Division by zero
                        '            'Let point go to Zero
                    End Try

                    ' l_dblWidth is already a whole number of pixels, so every slot step is exact.
                    l_lngX = l_lngX + CLng(l_dblWidth)

                Next

            Next

            l_lngDrawing = l_lngDrawing + 1
            ' The grid is finished once, after the negative pass and before the positive one.
            If l_lngDrawing = 1 Then
                m_DrawGrid3d_End(r)
            End If
        Loop

        m_DrawGrid3d_Box(r)

        l_Format.FormatFlags = StringFormatFlags.NoWrap
        l_Format.Alignment = StringAlignment.Center

        If m_blnXAxis Then
            ' Label layout is identical to the cylinder chart: one slot-wide box per legend entry,
            ' optionally rotated 45 degrees.
            For l_lngDrawing = 0 To System.Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                l_rctText = New RectangleF(r.Left + l_lngDrawing * l_dblWidth, r.Bottom + 10, l_dblWidth, 250)
                If m_blnXAxisLabelsRotated Then
                    _g.TranslateTransform(l_rctText.Left, l_rctText.Top + l_rctText.Width / 2)
                    _g.RotateTransform(-45)
                    l_rctText = New RectangleF(0, 0, l_rctText.Width, l_rctText.Height)
                End If
                _g.DrawString(m_arrItemsLegend(l_lngDrawing), m_XAxisValuesFont, Brushes.Black, l_rctText, l_Format)
                _g.ResetTransform()
            Next l_lngDrawing
        End If

    End Sub

    ''' <summary>
    ''' Draws one stacked 3D box per X slot: values form the outer loop and series the inner one,
    ''' and each series' segment sits on top of the previous one. There is a single pass and no
    ''' m_DrawGrid3d_End call.
    ''' </summary>
    Private Sub m_DrawStackedBarGraph3D(ByVal r As Rectangle)

        'r is the rectangle enclosing the drawing


        Dim l_dblHeigth As Double
        Dim l_dblSeriesHeigth As Single
        Dim l_dblWidth As Single
        Dim l_intNumberOfSeries As Integer
        Dim l_sngOffsetX As Single
        Dim l_sngOffsetY As Single
        Dim l_sngX As Single
        Dim l_rct As RectangleF
        Dim l_rctText As RectangleF
        Dim l_sngColor As Color
        Dim l_sngColorLight As Color
        Dim l_sngColorDark As Color
        Dim l_sngColor2 As Color
        Dim l_lngValue As Integer
        Dim l_lngSerie As Integer
        Dim l_intDrawing As Integer
        Dim l_rctaux As RectangleF
        Dim l_sngY As Single
        Dim l_dblValue As Single
        Dim l_Format As New StringFormat

        If m_lngNumX = 0 Then
            Exit Sub
        End If

        ' As elsewhere, UBound is the last series index, so the inner loop visits every series.
        l_intNumberOfSeries = UBound(m_arrSeries)
        'Width calculation
        l_dblWidth = (r.Width - m_sngSlantX) / m_lngNumX

        ' Every segment uses the full slant as its depth, because a stack fills one row rather
        ' than one row per series.
        l_sngOffsetX = m_sngSlantX
        l_sngOffsetY = m_sngSlantY

        m_DrawGrid3d_Start(r, l_dblWidth, True)

        l_Format.Alignment = StringAlignment.Center
        l_Format.FormatFlags = StringFormatFlags.NoWrap

        l_sngY = r.Bottom
        l_sngX = r.Left
        For l_lngValue = 0 To m_lngNumX - 1
            ' l_sngY is the running top of the current stack and restarts at r.Bottom for every
            ' slot.
            l_sngY = r.Bottom
            For l_lngSerie = 0 To l_intNumberOfSeries

                Try


                    m_CalculateColorRamp(l_lngSerie, l_sngColorLight, l_sngColor, l_sngColorDark, l_sngColor2, False)

                    ' Values are read by index from m_arrSeries; if reading or converting an item
                    ' throws, the Catch skips that segment and the stack top does not move.
                    l_dblValue = CSng(m_arrSeries(l_lngSerie).Item(l_lngValue))
                    ' Segment height is the absolute value as a share of m_dblSeriesMaxYAcum,
                    ' times the usable height, so negative values also stack upward. With max 200
                    ' and usable height 180, values 50 and 100 give 45 and 90 pixels, and the
                    ' second segment spans Bottom-135 to Bottom-45.
                    l_dblSeriesHeigth = Math.Abs(((l_dblValue / m_dblSeriesMaxYAcum) * (r.Height - m_sngSlantY)))
                    ' A one-pixel minimum keeps zero values visible as a thin segment.
                    If l_dblSeriesHeigth = 0 Then
                        l_dblSeriesHeigth = 1
                    End If

                    ' The segment's bottom is the current stack top, and it extends upward by its
                    ' height.
                    l_rctaux = New RectangleF(l_sngX, l_sngY - l_dblSeriesHeigth, l_dblWidth, l_dblSeriesHeigth)

                    With l_rctaux
                        Dim Rectangle3dRenderer As New Rectangle3dRenderer(_g, l_rctaux, l_sngOffsetX, l_sngOffsetY, r, l_sngColorLight, l_sngColor)
                    End With

                    If m_blnShowValues Or m_blnHotSpots = True Then
                        If l_dblSeriesHeigth < 0 Then
                            m_vcc.AddCaption(New ValueCaption(CInt(l_rctaux.Left + l_rctaux.Width / 2), CInt(l_rctaux.Top - l_dblSeriesHeigth + 10), l_dblValue.ToString))
                        Else
                            ' The caption is placed 10 pixels above the segment's top edge.
                            m_vcc.AddCaption(New ValueCaption(CInt(l_rctaux.Left + l_rctaux.Width / 2), CInt(l_rctaux.Top - 10), l_dblValue.ToString))
                        End If
                    End If


                    ' Raises the stack top, so the next series starts where this segment ends.
                    l_sngY = l_sngY - l_dblSeriesHeigth


                Catch ex As Exception
                End Try

            Next

            ' The slot step is a Single here, so positions keep fractional pixels instead of
            ' rounding per slot.
            l_sngX = l_sngX + l_dblWidth

        Next

        ' No grid-end call is made; only the box is drawn over the stacks.
        m_DrawGrid3d_Box(r)

        l_Format.FormatFlags = StringFormatFlags.NoWrap
        l_Format.Alignment = StringAlignment.Center

        If m_blnXAxis Then

            For l_intDrawing = 0 To CInt(System.Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1))
                l_rctText = New RectangleF(r.Left + l_intDrawing * l_dblWidth, r.Bottom + 10, l_dblWidth, 250)
                If m_blnXAxisLabelsRotated Then
                    _g.TranslateTransform(l_rctText.Left, l_rctText.Top + l_rctText.Width / 2)
                    _g.RotateTransform(-45)
                    l_rctText = New RectangleF(0, 0, l_rctText.Width, l_rctText.Height)
                End If
                _g.DrawString(m_arrItemsLegend(l_intDrawing), m_XAxisValuesFont, Brushes.Black, l_rctText, l_Format)
                _g.ResetTransform()
            Next l_intDrawing
        End If

    End Sub

    ''' <summary>
    ''' Works like the stacked bar chart, but each stack is m_intThickness wide and centred in its
    ''' slot; l_dblHeigth here holds the slot width, not a height.
    ''' </summary>
    Private Sub m_DrawStackedColumnGraph3D(ByVal r As Rectangle)

        'r is the rectangle enclosing the drawing


        Dim l_lngThickness As Single
        Dim l_dblHeigth As Single
        Dim l_dblSeriesHeigth As Single
        Dim l_intNumberOfSeries As Integer
        Dim l_sngOffsetX As Single
        Dim l_sngOffsetY As Single
        Dim l_sngX As Single
        Dim l_sngZeros() As Single
        Dim l_rct As RectangleF
        Dim l_rctText As RectangleF
        Dim l_sngColor As Color
        Dim l_sngColorLight As Color
        Dim l_sngColorDark As Color
        Dim l_sngColor2 As Color
        Dim l_lngValue As Integer
        Dim l_lngSerie As Integer
        Dim l_intDrawing As Integer
        Dim l_rctaux As RectangleF
        Dim l_sngY As Single
        Dim l_sngValue As Single
        Dim l_Format As New StringFormat

        If m_lngNumX = 0 Then
            Exit Sub
        End If

        l_intNumberOfSeries = UBound(m_arrSeries)
        'Width calculation
        l_dblHeigth = CSng((r.Width - m_sngSlantX) / m_lngNumX)

        ' Column thickness comes from the shared thickness setting, not from the slot width.
        l_lngThickness = m_intThickness
        l_sngOffsetX = m_sngSlantX
        l_sngOffsetY = m_sngSlantY

        m_DrawGrid3d_Start(r, l_dblHeigth, True)

        l_Format.Alignment = StringAlignment.Center
        l_Format.FormatFlags = StringFormatFlags.NoWrap

        ReDim l_sngZeros(m_lngNumX)

        l_sngY = r.Bottom
        ' Centres the first column: a slot 100 wide with thickness 30 puts it at r.Left+35, and
        ' each later column is one slot further right.
        l_sngX = r.Left + l_dblHeigth / 2 - l_lngThickness / 2
        For l_lngValue = 0 To m_lngNumX - 1
            l_sngY = r.Bottom
            For l_lngSerie = 0 To l_intNumberOfSeries

                Try


                    m_CalculateColorRamp(l_lngSerie, l_sngColorLight, l_sngColor, l_sngColorDark, l_sngColor2, False)

                    l_sngValue = CSng(m_arrSeries(l_lngSerie).Item(l_lngValue))
                    ' Same absolute height against m_dblSeriesMaxYAcum as the stacked bar chart,
                    ' so every segment rises from the stack top.
                    l_dblSeriesHeigth = Math.Abs(((l_sngValue / m_dblSeriesMaxYAcum) * (r.Height - m_sngSlantY)))
                    If l_dblSeriesHeigth = 0 Then
                        l_dblSeriesHeigth = 1
                    End If

                    ' The rectangle is only l_lngThickness wide, narrower than the slot whenever
                    ' the thickness is smaller.
                    l_rctaux = New RectangleF(l_sngX, l_sngY - l_dblSeriesHeigth, l_lngThickness, l_dblSeriesHeigth)

                    With l_rctaux
                        Dim Rectangle3dRenderer As New Rectangle3dRenderer(_g, l_rctaux, l_sngOffsetX, l_sngOffsetY, r, l_sngColorLight, l_sngColor)
                    End With

                    If m_blnShowValues Or m_blnHotSpots = True Then
                        If l_dblSeriesHeigth < 0 Then
                            m_vcc.AddCaption(New ValueCaption(CInt(l_rctaux.Left + l_rctaux.Width / 2), CInt(l_rctaux.Top - l_dblSeriesHeigth + 10), l_sngValue.ToString))
                        Else
                            m_vcc.AddCaption(New ValueCaption(CInt(l_rctaux.Left + l_rctaux.Width / 2), CInt(l_rctaux.Top - 10), l_sngValue.ToString))
                        End If
                    End If


                    ' Moves the stack top up for the next series in this column.
                    l_sngY = l_sngY - l_dblSeriesHeigth

                Catch ex As Exception
                End Try

            Next

            l_sngX = l_sngX + l_dblHeigth
        Next

        m_DrawGrid3d_Box(r)

        l_Format.FormatFlags = StringFormatFlags.NoWrap
        l_Format.Alignment = StringAlignment.Center
        If m_blnXAxis Then
            For l_intDrawing = 0 To CInt(System.Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1))
                ' The label boxes still use the full slot width, so labels are centred under the
                ' columns.
                l_rctText = New RectangleF(r.Left + l_intDrawing * l_dblHeigth, r.Bottom + 10, l_dblHeigth, 250)
                If m_blnXAxisLabelsRotated Then
                    _g.TranslateTransform(l_rctText.Left, l_rctText.Top + l_rctText.Width / 2)
                    _g.RotateTransform(-45)
                    l_rctText = New RectangleF(0, 0, l_rctText.Width, l_rctText.Height)
                End If
                _g.DrawString(m_arrItemsLegend(l_intDrawing), m_XAxisValuesFont, Brushes.Black, l_rctText, l_Format)
                _g.ResetTransform()
            Next l_intDrawing
        End If

    End Sub

    ''' <summary>
    ''' Draws m_arrSeries against the non-accumulated min, middle and range fields, as columns
    ''' m_intThickness wide in each slot, each series shifted right by its index times the
    ''' per-series slant. Drawing uses the same two passes as the bar chart, negatives before
    ''' m_DrawGrid3d_End and the rest after it.
    ''' </summary>
    Private Sub m_DrawColumnGraph3D(ByVal r As Rectangle)


        Dim l_lngThickness As Single
        Dim l_lngHeigthBase As Single
        Dim l_dblHeigth As Long
        Dim l_dblSeriesHeigth As Long
        Dim l_intNumberOfSeries As Long
        Dim l_sngOffsetX As Single
        Dim l_sngOffsetY As Single
        Dim l_dblX As Single
        Dim l_rct As RectangleF
        Dim l_rctText As RectangleF
        Dim l_sngColor As Color
        Dim l_sngColorLight As Color
        Dim l_sngColorDark As Color
        Dim l_sngColor2 As Color
        Dim l_svdValue As Object
        Dim l_intSerie As Long
        Dim l_lngValue As Long
        Dim l_lngDrawing As Long
        Dim l_rctaux As RectangleF
        Dim l_dblY As Single
        Dim l_sngValue As Single
        Dim l_strValue As String
        Dim l_Format As New StringFormat

        If m_lngNumX = 0 Then
            Exit Sub
        End If

        l_intNumberOfSeries = UBound(m_arrSeries)
        'Width calculation
        l_lngHeigthBase = (r.Width - m_sngSlantX) / m_lngNumX
        ' The slot width is kept as a Single, so column positions are not rounded per slot.
        l_lngThickness = m_intThickness

        ' The per-series shares of the slant are used both as the renderer depth and as the
        ' horizontal step between series.
        l_sngOffsetX = m_sngSlantX / CLng((l_intNumberOfSeries + 1))
        l_sngOffsetY = m_sngSlantY / CLng((l_intNumberOfSeries + 1))

        'The height rectangle is the same compared to others
        'because we are calculating percentages
        m_DrawGrid3d_Start(r, l_lngHeigthBase, False)

        l_Format.Alignment = StringAlignment.Center
        l_Format.FormatFlags = StringFormatFlags.NoWrap

        l_lngDrawing = 0
        Do While l_lngDrawing < 2
            For l_intSerie = l_intNumberOfSeries To 0 Step -1
                ' After the next two lines the net shift is l_intSerie*l_sngOffsetX, so series 0
                ' is centred in its slot and each deeper series moves one step right. With slot
                ' 100, thickness 30 and offset 10, series 2 starts at r.Left+55.
                l_dblX = r.Left + l_lngHeigthBase / 2 - l_lngThickness / 2
                l_dblX = l_dblX + (l_intNumberOfSeries * l_sngOffsetX)

                l_dblX = l_dblX - ((l_intNumberOfSeries - l_intSerie) * l_sngOffsetX)

                ' Zero-line row from the non-accumulated fields, with the same front-lower row
                ' offset as the other charts.
                l_dblHeigth = r.Bottom - m_sngSlantY - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height - m_sngSlantY))

                l_dblHeigth = l_dblHeigth + (l_intNumberOfSeries - l_intSerie + 1) * m_sngSlantY / (l_intNumberOfSeries + 1)


                'GetColors for this series
                m_CalculateColorRamp(l_intSerie, l_sngColorLight, l_sngColor, l_sngColorDark, l_sngColor2, False)


                For Each l_svdValue In m_arrSeries(l_intSerie)
                    Try
                        ' There is no one-pixel minimum here: a value exactly at the zero level
                        ' gives a zero-height column, which is drawn in pass 1.
                        l_dblSeriesHeigth = CLng((((l_svdValue - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height - m_sngSlantY)) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height - m_sngSlantY)))

                        ' And binds before Or: negatives in pass 0, zero and positives in a later
                        ' pass.
                        If l_dblSeriesHeigth < 0 And l_lngDrawing = 0 Or (l_dblSeriesHeigth >= 0 And l_lngDrawing > 0) Then

                            ' Negative columns hang down from the baseline with swapped colours;
                            ' positive columns rise from it.
                            If l_dblSeriesHeigth < 0 Then
                                l_rctaux = New RectangleF(CSng(l_dblX), l_dblHeigth, l_lngThickness, -l_dblSeriesHeigth)
                                With l_rctaux
                                    Dim Rectangle3dRenderer As New Rectangle3dRenderer(_g, l_rctaux, l_sngOffsetX, l_sngOffsetY, r, l_sngColor, l_sngColorLight)
                                End With

                            Else
                                l_rctaux = New RectangleF(CSng(l_dblX), l_dblHeigth - l_dblSeriesHeigth, l_lngThickness, l_dblSeriesHeigth)
                                With l_rctaux
                                    Dim Rectangle3dRenderer As New Rectangle3dRenderer(_g, l_rctaux, l_sngOffsetX, l_sngOffsetY, r, l_sngColorLight, l_sngColor)
                                End With

                            End If

                            If m_blnShowValues Or m_blnHotSpots = True Then
                                If l_dblSeriesHeigth < 0 Then
                                    m_vcc.AddCaption(New ValueCaption(CInt(l_rctaux.Left + l_rctaux.Width / 2), CInt(l_rctaux.Top - l_dblSeriesHeigth + 10), CStr(l_svdValue)))
                                Else
                                    m_vcc.AddCaption(New ValueCaption(CInt(l_rctaux.Left + l_rctaux.Width / 2), CInt(l_rctaux.Top - 10), CStr(l_svdValue)))
                                End If
                            End If

                        End If

                    Catch ex As Exception
                        '            'Division by zero
                        '            'Let point go to Zero
                    End Try

                    ' Moves to the next slot even after a failed value, keeping each later value
                    ' in its own slot.
                    l_dblX = l_dblX + l_lngHeigthBase

                Next

            Next


            l_lngDrawing = l_lngDrawing + 1
            If l_lngDrawing = 1 Then
                m_DrawGrid3d_End(r)
            End If

        Loop

        m_DrawGrid3d_Box(r)

        l_Format.FormatFlags = StringFormatFlags.NoWrap
        l_Format.Alignment = StringAlignment.Center
        If m_blnXAxis Then
            ' Labels stop at the shorter of the legend and the slot count.
            For l_lngDrawing = 0 To System.Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                l_rctText = New RectangleF(r.Left + l_lngDrawing * l_lngHeigthBase, r.Bottom + 10, l_lngHeigthBase, 250)
                If m_blnXAxisLabelsRotated Then
                    _g.TranslateTransform(l_rctText.Left, l_rctText.Top + l_rctText.Width / 2)
                    _g.RotateTransform(-45)
                    l_rctText = New RectangleF(0, 0, l_rctText.Width, l_rctText.Height)
                End If
                _g.DrawString(m_arrItemsLegend(CInt(l_lngDrawing)), m_XAxisValuesFont, Brushes.Black, l_rctText, l_Format)
                _g.ResetTransform()
            Next l_lngDrawing
        End If

    End Sub

    ''' <summary>
    ''' Draws each series as a 3D polyline through its values, one Line3dRenderer segment for each
    ''' pair of neighbouring points, in a single back-to-front pass over the series.
    ''' </summary>
    Private Sub m_DrawLineGraph3d(ByVal r As Rectangle)

        'r is the rectangle enclosing the drawing
        Dim l_dblWidth As Long
        Dim l_dblHeigth As Long
        Dim l_dblSeriesHeigth As Long
        Dim l_dblSerieLastHeigth As Long
        Dim l_intNumberOfSeries As Long
        Dim l_sngOffsetX As Single
        Dim l_sngOffsetY As Single
        Dim l_dblX As Long
        Dim l_rct As RectangleF
        Dim l_rctText As RectangleF
        Dim l_sngColor As Color
        Dim l_sngColorLight As Color
        Dim l_sngColorDark As Color
        Dim l_sngColor2 As Color
        Dim l_svdValue As Object
        Dim l_intSerie As Long
        Dim l_lngValue As Long
        Dim l_lngDrawing As Long
        Dim l_rctaux As RectangleF
        Dim l_sngValue As Single
        Dim l_strValue As String
        Dim l_Format As New StringFormat

        If m_lngNumX = 0 Then
            Exit Sub
        End If

        l_intNumberOfSeries = UBound(m_arrSeries)
        'Width calculation
        l_dblWidth = CLng((r.Width - m_sngSlantX) / System.Math.Max(m_lngNumX - 1, 1))

        ' Points sit on slot boundaries, so m_lngNumX points span m_lngNumX-1 gaps, and Max keeps
        ' a single point from dividing by zero. Width 420, slant 20 and 5 points give 100 pixels
        ' per gap.
        m_DrawGrid3d_Start(r, l_dblWidth, False)

        l_Format.Alignment = StringAlignment.Center
        l_Format.LineAlignment = StringAlignment.Center
        l_Format.FormatFlags = StringFormatFlags.NoWrap

        ' Each series gets an equal share of both slants as its line depth.
        l_sngOffsetX = m_sngSlantX / CLng(l_intNumberOfSeries + 1)
        l_sngOffsetY = m_sngSlantY / CLng(l_intNumberOfSeries + 1)

        ' Here l_lngDrawing is the series index, running from the last series down to series 0.
        For l_lngDrawing = l_intNumberOfSeries To 0 Step -1
            ' Same diagonal row start as the cylinder chart: series 0 begins at r.Left.
            l_dblX = r.Left + m_sngSlantX
            l_dblX = l_dblX - ((l_intNumberOfSeries - l_lngDrawing + 1) * m_sngSlantX / (l_intNumberOfSeries + 1))

            ' Zero-line row from the non-accumulated fields; series nearer the front are placed
            ' lower.
            l_dblHeigth = r.Bottom - m_sngSlantY - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height - m_sngSlantY))

            'Offset to give 3d appearance
            l_dblHeigth = l_dblHeigth + ((l_intNumberOfSeries - l_lngDrawing + 1) * m_sngSlantY / (l_intNumberOfSeries + 1))

            m_CalculateColorRamp(l_lngDrawing, l_sngColorLight, l_sngColor, l_sngColorDark, l_sngColor2, False)


            ' A count of zero marks that no earlier point exists in this series, so the first
            ' value only records its height.
            l_lngValue = 0

            For Each l_svdValue In m_arrSeries(CInt(l_lngDrawing))

                Try
                    ' Height of this point above (positive) or below (negative) the zero line, in
                    ' pixels.
                    l_dblSeriesHeigth = CLng((((l_svdValue - m_dblSeriesMinY) / m_dblSeriesRangeY) * (r.Height - m_sngSlantY)) - ((m_dblSeriesMiddleY / m_dblSeriesRangeY) * (r.Height - m_sngSlantY)))

                    ' The rectangle runs from the previous point, one gap to the left at baseline
                    ' minus its height, to the current point. Its height, lastH minus h, is
                    ' negative when the line rises, so its two corners encode the direction: a
                    ' last height of 40 and a current height of 70 give -30.
                    If l_lngValue > 0 Then 'Do not draw the first point
                        l_rct = New RectangleF(l_dblX - l_dblWidth, l_dblHeigth - l_dblSerieLastHeigth, l_dblWidth, l_dblSerieLastHeigth - l_dblSeriesHeigth)
                        Dim Line3dRenderer As New Line3dRenderer(_g, l_rct, l_sngOffsetX, l_sngOffsetY, r, l_sngColorLight, l_sngColor)
                    End If

                    ' Captions sit on the points themselves, 10 pixels below negative points and
                    ' 10 above the rest.
                    If m_blnShowValues Or m_blnHotSpots = True Then
                        If l_dblSeriesHeigth < 0 Then
                            m_vcc.AddCaption(New ValueCaption(CInt(l_dblX), CInt(l_dblHeigth - l_dblSeriesHeigth + 10), CStr(l_svdValue)))
                        Else
                            m_vcc.AddCaption(New ValueCaption(CInt(l_dblX), CInt(l_dblHeigth - l_dblSeriesHeigth - 10), CStr(l_svdValue)))
                        End If
                    End If
                    ' The last height and the count change only when the value succeeded, so after
                    ' a failed value the next segment starts from the last good height, drawn from
                    ' the failed point's x position.
                    l_dblSerieLastHeigth = l_dblSeriesHeigth
                    l_lngValue = l_lngValue + 1

                Catch ex As Exception
                    '            'Division by zero
                    '            'Let point go to Zero
                End Try

                ' Moves to the next point one gap to the right even when the value failed.
                l_dblX = l_dblX + l_dblWidth
            Next

        Next

        ' The grid end and the box are drawn once, after every series, so both are painted over
        ' all lines.
        m_DrawGrid3d_End(r)

        m_DrawGrid3d_Box(r)

        ' Labels go back to top line alignment.
        l_Format.LineAlignment = StringAlignment.Near
        l_Format.FormatFlags = StringFormatFlags.NoWrap
        l_Format.Alignment = StringAlignment.Center
        If m_blnXAxis Then
            For l_lngDrawing = 0 To System.Math.Min(UBound(m_arrItemsLegend), m_lngNumX - 1)
                ' Labels are centred on the points: each box starts half a gap left of its point.
                l_rctText = New RectangleF(r.Left + l_lngDrawing * l_dblWidth - l_dblWidth / 2, r.Bottom + 10, l_dblWidth, 250)
                If m_blnXAxisLabelsRotated Then
                    _g.TranslateTransform(l_rctText.Left, l_rctText.Top + l_rctText.Width / 2)
                    _g.RotateTransform(-45)
                    l_rctText = New RectangleF(0, 0, l_rctText.Width, l_rctText.Height)
                End If
                _g.DrawString(m_arrItemsLegend(CInt(l_lngDrawing)), m_XAxisValuesFont, Brushes.Black, l_rctText, l_Format)
                _g.ResetTransform()
            Next l_lngDrawing
        End If

    End Sub

    ''' <summary>
    ''' Shows a floating caption for the value under the pointer, 15 pixels to its right, with text
    ''' formatted by m_strValuesFormat; it works only with hot spots on, because only then are
    ''' captions collected.
    ''' </summary>
    Private Sub Super2D3dGraph_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If m_blnHotSpots = True Then
            Dim l_capt As ValueCaption = m_vcc.HitTest(e.X, e.Y)
            If Not l_capt Is Nothing Then
                m_caption = New ValueCaption(CInt(e.X + 15), CInt(e.Y), l_capt.Text(m_strValuesFormat))
                ' A new caption is built on every move over a hit, so the caption follows the
                ' pointer, and each move repaints.
                m_RefreshGraph(True)
            ElseIf m_caption IsNot Nothing Then
                m_caption = Nothing
                m_RefreshGraph(True)
            End If
        End If
    End Sub

    Private Sub Super2DGraph_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Every size change triggers a redraw; the routines above recompute all slots and heights
        ' from their rectangle on each call, and nothing is cached between draws.
        m_RefreshGraph(True)
    End Sub


End Class
