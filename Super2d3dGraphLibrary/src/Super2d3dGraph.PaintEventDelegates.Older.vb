' Declares three delegate signatures for the graph control; each passes a handler the Graphics
' surface to draw on.
Imports System.Drawing.Drawing2D
Imports System.Threading.Thread

Partial Public Class Super2D3dGraph
    Inherits UserControl


#Region "Events"

    Public Delegate Sub AfterPaintEventHandler(ByVal g As Graphics)
    Public Delegate Sub BeforeEndPaintEventHandler(ByVal g As Graphics)
    Public Delegate Sub BeginPaintEventHandler(ByVal g As Graphics)
#End Region

End Class
