' Declares the Add-in Express module as a COM-registered partial class, holding every ribbon and
' command bar control it exposes as a field, plus a little per-instance state. The ribbon side is
' a tab with groups, buttons, a combo box, separators, items and a menu of buttons. The command
' bar side is one bar with buttons and a combo box. Each control field is WithEvents, so handlers
' in this class can bind to it with Handles clauses. The window wrapper, stored calculation mode
' and progress form are instance fields, so their values persist between event calls on the same
' module.
Imports Microsoft.VisualBasic
Imports System
Imports System.ComponentModel
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports AddinExpress.MSO

<System.Runtime.InteropServices.Guid("EFD0DECE-79CA-440F-B326-F2DC52D229AB"), System.Runtime.InteropServices.ProgId("SixSigmaToolbox.AddinModule")>
Partial Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

    ''' <summary>
    ''' WithEvents means that assigning a new object to this field moves Handles-bound handlers from
    ''' the old control to the new one, so the field must be assigned before its events can reach
    ''' any handler.
    ''' </summary>
    Friend WithEvents AdxRibbonTabDALTATO As AddinExpress.MSO.ADXRibbonTab
    Friend WithEvents MCGroup As AddinExpress.MSO.ADXRibbonGroup
    Friend WithEvents MCAddOutput As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCSimulate As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonSeparator1 As AddinExpress.MSO.ADXRibbonSeparator
    Friend WithEvents MCIterations As AddinExpress.MSO.ADXRibbonComboBox
    Friend WithEvents MCClearOutputList As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCOptions As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonSeparator2 As AddinExpress.MSO.ADXRibbonSeparator
    Friend WithEvents AdxRibbonItem1 As AddinExpress.MSO.ADXRibbonItem
    Friend WithEvents AdxRibbonItem2 As AddinExpress.MSO.ADXRibbonItem
    Friend WithEvents AdxRibbonItem3 As AddinExpress.MSO.ADXRibbonItem
    Friend WithEvents ImageList64 As System.Windows.Forms.ImageList
    Friend WithEvents AdxRibbonGroup1 As AddinExpress.MSO.ADXRibbonGroup
    Friend WithEvents ImageList32 As System.Windows.Forms.ImageList
    Friend WithEvents MCIdentify As AddinExpress.MSO.ADXRibbonButton
    ''' <summary>
    ''' The command bar controls are objects separate from the ribbon controls, so setting a
    ''' property on a ribbon field never changes its command bar counterpart; each side must be
    ''' updated on its own.
    ''' </summary>
    Friend WithEvents AdxCommandBar1 As AddinExpress.MSO.ADXCommandBar
    Friend WithEvents AdxCommandBarIdentify As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents AdxCommandBarDefineInput As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents AdxCommandBarAddoutput As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents AdxCommandBarIterations As AddinExpress.MSO.ADXCommandBarComboBox
    Friend WithEvents AdxCommandBarClearAll As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents AdxCommandBarOptions As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents AdxCommandBarRunSim As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents AdxCommandBarAbout As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents AdxCommandBarGiveFeedback As AddinExpress.MSO.ADXCommandBarButton
    Friend WithEvents AdxRibbonMenu2 As AddinExpress.MSO.ADXRibbonMenu
    Friend WithEvents MCNormal As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCUniform As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCDiscreteUniform As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonMenuSeparator1 As AddinExpress.MSO.ADXRibbonMenuSeparator
    Friend WithEvents MCBernoulli As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCBinomial As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCGeometric As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCNegativeBinomial As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCHypergeometric As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCPoisson As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonMenuSeparator2 As AddinExpress.MSO.ADXRibbonMenuSeparator
    Friend WithEvents MCBeta As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCCauchy As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCExponential As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCGamma As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCLaplace As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCLogistic As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCLoglogistic As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCLognormal As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCTriangular As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCWeibull As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonMenuSeparator3 As AddinExpress.MSO.ADXRibbonMenuSeparator
    Friend WithEvents MCSampleFromRange As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonMenuSeparator4 As AddinExpress.MSO.ADXRibbonMenuSeparator
    Friend WithEvents MCChisquare As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCFdistribution As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCStudentT As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCErlang As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCGeneralPareto As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCGumbel As AddinExpress.MSO.ADXRibbonButton

    ''' <summary>
    ''' Stored on the module instance rather than created per call, so one wrapper object is shared
    ''' by every handler that reads this field.
    ''' </summary>
    Private ExcelWindow As MyWinApiWindow

    ''' <summary>
    ''' Holds one Excel calculation-mode value on the instance, so a mode read in one handler is
    ''' still available to later ones.
    ''' </summary>
    Private StoreCalcMode As Excel.XlCalculation

    ''' <summary>
    ''' Dim at class level in Visual Basic is Private, so this form reference is visible only inside
    ''' this class.
    ''' </summary>
    Dim ProgressWindow As frmMCProgress

#Region " Component Designer "
    ''' <summary>
    ''' Container for designer-created components; components added to it can be disposed together
    ''' with it.
    ''' </summary>
    Private components As IContainer
#End Region

End Class
