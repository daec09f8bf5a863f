Partial Public Class XLLRandomNumbers
    Inherits AddinExpress.MSO.ADXXLLModule
    
    Friend WithEvents AdxExcelParameterDescriptor45 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor46 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor15 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelFunctionDescriptor24 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor47 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor48 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelFunctionDescriptor25 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor49 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor50 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor51 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelFunctionDescriptor26 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor52 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor53 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelFunctionDescriptor27 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor54 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor55 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelFunctionDescriptor28 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor56 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelFunctionDescriptor29 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor57 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelFunctionDescriptor30 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor58 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelFunctionDescriptor31 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor59 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor60 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor61 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelFunctionDescriptor32 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor62 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelFunctionDescriptor33 As AddinExpress.MSO.ADXExcelFunctionDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor63 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor64 As AddinExpress.MSO.ADXExcelParameterDescriptor
    
    Friend WithEvents AdxExcelParameterDescriptor65 As AddinExpress.MSO.ADXExcelParameterDescriptor
End Class
