' Stand-in for the add-in framework's command-bar (toolbar) controls (AddinExpress.MSO): the properties
' the add-in's designer sets, enumerable Controls for the host, and PerformClick for the host.

Public Class ADXCommandBar
    Inherits ContainedComponent

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub

    Public Property CommandBarName As String
    Public Property CommandBarTag As String
    Public ReadOnly Property Controls As New List(Of ADXCommandBarControl)
    Public Property Enabled As Boolean = True
    Public Property Visible As Boolean = True
    Public Property SupportedApps As ADXOfficeHostApp
    Public Property UpdateCounter As Integer
End Class

Public MustInherit Class ADXCommandBarControl
    Inherits ContainedComponent

    Protected Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub

    Public Property Caption As String
    Public Property ControlTag As String
    Public Property BeginGroup As Boolean
    Public Property UpdateCounter As Integer
End Class

Public Class ADXCommandBarButton
    Inherits ADXCommandBarControl

    Public Event Click(ByVal sender As Object)

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub

    Public Property Image As Integer = -1
    Public Property ImageList As System.Windows.Forms.ImageList
    Public Property ImageTransparentColor As System.Drawing.Color

    ''' <summary>What the host calls when the user clicks the button.</summary>
    Public Sub PerformClick()
        RaiseEvent Click(Me)
    End Sub
End Class

Public Class ADXCommandBarComboBox
    Inherits ADXCommandBarControl

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub

    Public ReadOnly Property Items As New List(Of String)
    ''' <summary>What the user typed or picked.</summary>
    Public Property Text As String
End Class
