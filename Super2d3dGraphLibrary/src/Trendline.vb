''' <summary>
''' The least-squares line of a series, from its smallest to its largest X.
''' </summary>
Public Class Trendline
    Public x1, y1, x2, y2 As Double
End Class

Public Class Statistics
    ''' <summary>
    ''' Items that are arrays are (x, y) points; any other item is the y of x = its index.
    ''' Empty items are skipped.
    ''' </summary>
    Public Shared Function CalculateLinearRegression2D(ByVal serie As ArrayList) As Trendline
        Dim n, sx, sy, sxx, sxy As Double
        Dim x, y, slope, intercept As Double
        Dim tl As New Trendline
        tl.x1 = Double.MaxValue
        tl.x2 = Double.MinValue
        For i As Integer = 0 To serie.Count - 1
            If serie(i) Is Nothing Then Continue For
            If IsArray(serie(i)) Then
                x = CDbl(serie(i)(0))
                y = CDbl(serie(i)(1))
            Else
                x = i
                y = CDbl(serie(i))
            End If
            n += 1 : sx += x : sy += y : sxx += x * x : sxy += x * y
            tl.x1 = Math.Min(tl.x1, x)
            tl.x2 = Math.Max(tl.x2, x)
        Next
        ' One point, or all at the same X, gives a flat line through the mean.
        If n * sxx - sx * sx <> 0 Then slope = (n * sxy - sx * sy) / (n * sxx - sx * sx)
        If n > 0 Then intercept = (sy - slope * sx) / n
        tl.y1 = intercept + slope * tl.x1
        tl.y2 = intercept + slope * tl.x2
        Return tl
    End Function
End Class
