' Stand-in for the add-in framework's ribbon controls (AddinExpress.MSO): the properties the add-in's
' designer sets, enumerable Controls/Items for the host to draw, and PerformClick for the host.

''' <summary>The designer sets 524288 on every control: Excel's workbook ribbon.</summary>
<Flags()>
Public Enum ADXRibbons
    ExcelWorkbook = 524288
End Enum

Public Enum ADXRibbonXControlSize
    adxRibbonXControlSizeRegular = 0
    adxRibbonXControlSizeLarge = 1
End Enum

Public MustInherit Class ADXRibbonControl
    Inherits ContainedComponent

    Protected Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub

    Public Property Caption As String
    Public Property Id As String
    Public Property Ribbons As ADXRibbons
    Public Property Image As Integer = -1
    Public Property ImageList As System.Windows.Forms.ImageList
    Public Property ImageTransparentColor As System.Drawing.Color
    Public Property Size As ADXRibbonXControlSize
    Public Property Visible As Boolean = True
End Class

''' <summary>A tab, group or menu: its Controls are in the order the designer adds them.</summary>
Public MustInherit Class ADXRibbonContainer
    Inherits ADXRibbonControl

    Protected Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub

    Public ReadOnly Property Controls As New List(Of ADXRibbonControl)
End Class

Public Class ADXRibbonTab
    Inherits ADXRibbonContainer

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub
End Class

Public Class ADXRibbonGroup
    Inherits ADXRibbonContainer

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub
End Class

Public Class ADXRibbonMenu
    Inherits ADXRibbonContainer

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub
End Class

Public Class ADXRibbonButton
    Inherits ADXRibbonControl

    Public Event OnClick(ByVal sender As Object)

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub

    ''' <summary>What the host calls when the user clicks the button.</summary>
    Public Sub PerformClick()
        RaiseEvent OnClick(Me)
    End Sub
End Class

Public Class ADXRibbonSeparator
    Inherits ADXRibbonControl

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub
End Class

Public Class ADXRibbonMenuSeparator
    Inherits ADXRibbonControl

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub
End Class

Public Class ADXRibbonItem
    Inherits ADXRibbonControl

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub
End Class

Public Class ADXRibbonComboBox
    Inherits ADXRibbonControl

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub

    Public ReadOnly Property Items As New List(Of ADXRibbonItem)
    ''' <summary>What the user typed or picked.</summary>
    Public Property Text As String
End Class
