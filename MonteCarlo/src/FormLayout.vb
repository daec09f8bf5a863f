''' <summary>
''' Placement helper for the screen layouts that are written by hand.
''' </summary>
Friend Module FormLayout
    ''' <summary>
    ''' Adds a label to the parent; a label without text is a value field and is right-aligned.
    ''' </summary>
    Friend Function AddLabel(ByVal parent As Control, ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer) As Label
        Dim lbl As New Label
        lbl.Text = text
        lbl.Location = New Point(x, y)
        lbl.Size = New Size(width, 18)
        lbl.TextAlign = If(text = "", ContentAlignment.MiddleRight, ContentAlignment.MiddleLeft)
        parent.Controls.Add(lbl)
        Return lbl
    End Function
End Module
