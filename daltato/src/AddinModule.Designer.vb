Imports AddinExpress.MSO

Partial Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

    Friend WithEvents MCInverseGaussian As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCMaxwell As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCRaleigh As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents AdxRibbonMenuSeparator5 As AddinExpress.MSO.ADXRibbonMenuSeparator
    Friend WithEvents AdxRibbonMenu1 As AddinExpress.MSO.ADXRibbonMenu
    Friend WithEvents MCAbout As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCUpdateOnline As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCSendFeedback As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCDiscreteTriangular As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCUserDefined As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCRunMacro As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents MCPertDistribution As AddinExpress.MSO.ADXRibbonButton
    Friend WithEvents adxExcelEvents As AddinExpress.MSO.ADXExcelAppEvents
End Class
