''' <summary>
''' The caption of one value: where its text goes (X, Y), the point it belongs to (X_HotSpot,
''' Y_HotSpot) and, once a zone is added, the shape that a mouse hit test matches.
''' </summary>
<Description("Etiqueta de un valor: posición, punto de origen y zona de selección.")> Public Class ValueCaption
    Public seriesIndex As Integer
    Public itemIndex As Integer
    Public X, Y As Double
    Public X_HotSpot, Y_HotSpot As Double
    Public X_Old, Y_Old As Double
    Public X_BestSoFar, Y_BestSoFar As Double
    Public ValueNumeric As Double
    Public z As Double
    Public Size As SizeF
    Public RECT As RectangleF
    Public PATH As GraphicsPath
    Public ShowDisplacementLine As Boolean
    ' Direction in which the smart placement moves the caption when it collides: +1 right/down,
    ' -1 left/up.
    Public sngXDisplacementDirection As Single = 0
    Public sngYDisplacementDirection As Single = -1
    Private m_strCaption As String

    ''' <summary>
    ''' A String value is the caption text (its number, if it has one, is the value); any other
    ''' value is the number, shown through the format that Caption receives.
    ''' </summary>
    Public Sub New(ByVal seriesIndex As Integer, ByVal itemIndex As Integer, ByVal x As Double, ByVal y As Double, ByVal value As Object)
        Me.New(seriesIndex, itemIndex, x, y, value, x, y)
    End Sub

    Public Sub New(ByVal seriesIndex As Integer, ByVal itemIndex As Integer, ByVal x As Double, ByVal y As Double, ByVal value As Object, ByVal x_HotSpot As Double, ByVal y_HotSpot As Double)
        Me.seriesIndex = seriesIndex
        Me.itemIndex = itemIndex
        Me.X = x
        Me.Y = y
        Me.X_HotSpot = x_HotSpot
        Me.Y_HotSpot = y_HotSpot
        X_BestSoFar = x
        Y_BestSoFar = y
        If TypeOf value Is String Then
            m_strCaption = value
            Double.TryParse(value, ValueNumeric)
        ElseIf value IsNot Nothing Then
            ValueNumeric = CDbl(value)
        End If
    End Sub

    ''' <summary>
    ''' Pie slices: the caption text and the slice's value (its sweep).
    ''' </summary>
    Public Sub New(ByVal seriesIndex As Integer, ByVal itemIndex As Integer, ByVal x As Double, ByVal y As Double, ByVal caption As String, ByVal value As Double)
        Me.New(seriesIndex, itemIndex, x, y, caption, value, x, y)
    End Sub

    Public Sub New(ByVal seriesIndex As Integer, ByVal itemIndex As Integer, ByVal x As Double, ByVal y As Double, ByVal caption As String, ByVal value As Double, ByVal x_HotSpot As Double, ByVal y_HotSpot As Double)
        Me.New(seriesIndex, itemIndex, x, y, CObj(caption), x_HotSpot, y_HotSpot)
        Me.ValueNumeric = value
    End Sub

    Public Sub New(ByVal seriesIndex As Integer, ByVal itemIndex As Integer, ByVal x As Double, ByVal y As Double, ByVal caption As String, ByVal value As Double, ByVal x_HotSpot As Double, ByVal y_HotSpot As Double, ByVal xDirection As Single, ByVal yDirection As Single)
        Me.New(seriesIndex, itemIndex, x, y, caption, value, x_HotSpot, y_HotSpot)
        sngXDisplacementDirection = xDirection
        sngYDisplacementDirection = yDirection
    End Sub

    ''' <summary>
    ''' The text given, or else the value in the format. Setting it fixes the text.
    ''' </summary>
    Public Property Caption(Optional ByVal format As String = "") As String
        Get
            If m_strCaption IsNot Nothing Then Return m_strCaption
            Return ValueNumeric.ToString(format)
        End Get
        Set(ByVal value As String)
            m_strCaption = value
        End Set
    End Property

    ''' <summary>
    ''' caption(format) reads Caption. A default property needs a required parameter, which
    ''' Caption cannot have, since it is also set without one.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal format As String) As String
        Get
            Return Caption(format)
        End Get
    End Property

    Public Sub MoveTo(ByVal x As Double, ByVal y As Double)
        Me.X = x
        Me.Y = y
    End Sub

    ''' <summary>
    ''' Distance from the caption to its point.
    ''' </summary>
    Public ReadOnly Property Displacement() As Double
        Get
            Return Math.Sqrt((X - X_HotSpot) ^ 2 + (Y - Y_HotSpot) ^ 2)
        End Get
    End Property

    Public ReadOnly Property HasShape() As Boolean
        Get
            Return PATH IsNot Nothing
        End Get
    End Property

    Public Function Contains(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return HasShape AndAlso PATH.IsVisible(x, y)
    End Function

    Public Sub AddZoneRectangle(ByVal r As RectangleF)
        RECT = r
        PATH = New GraphicsPath()
        PATH.AddRectangle(r)
    End Sub

    Public Sub AddZonePath(ByVal p As GraphicsPath)
        PATH = CType(p.Clone(), GraphicsPath)
    End Sub

    Public Sub AddZonePie(ByVal r As RectangleF, ByVal startAngle As Single, ByVal sweepAngle As Single)
        PATH = New GraphicsPath()
        PATH.AddPie(r.X, r.Y, r.Width, r.Height, startAngle, sweepAngle)
    End Sub

    Public Sub AddZoneCircle(ByVal r As RectangleF)
        PATH = New GraphicsPath()
        PATH.AddEllipse(r)
    End Sub
End Class
