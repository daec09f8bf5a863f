' Declares an Excel XLL module that is exposed to COM and built on the Add-in Express base class.
' It holds designer fields for one function category, two function descriptors and three parameter
' descriptors, plus shared state that all callers see as a single copy.
Imports AddinExpress.MSO

<System.Runtime.InteropServices.ComVisible(True)>
Partial Public Class XLLRandomNumbers
  Inherits ADXXLLModule
#Region " Component Designer generated code "

  'Required by the Component Designer.

  Friend WithEvents AdxExcelFunctionCategory As AddinExpress.MSO.ADXExcelFunctionCategory
  Friend WithEvents AdxExcelFunctionDescriptor1 As AddinExpress.MSO.ADXExcelFunctionDescriptor
  Friend WithEvents AdxExcelParameterDescriptor1 As AddinExpress.MSO.ADXExcelParameterDescriptor
  Friend WithEvents AdxExcelParameterDescriptor2 As AddinExpress.MSO.ADXExcelParameterDescriptor
  Friend WithEvents AdxExcelFunctionDescriptor2 As AddinExpress.MSO.ADXExcelFunctionDescriptor
  Friend WithEvents AdxExcelParameterDescriptor3 As AddinExpress.MSO.ADXExcelParameterDescriptor
#End Region
  ''' <summary>
  ''' Shared, so one reference serves every instance, and it stays Nothing until something assigns
  ''' it.
  ''' </summary>
  Public Shared refAddin As AddinModule
  Public Shared GenerateRandom As Boolean = True
  Public Shared Percentil As Double = 0.5
  Public Shared FlipCell As Integer = -1
  ''' <summary>
  ''' Starts empty and is created once per process.
  ''' </summary>
  Public Shared Cells As New List(Of CellInfoType)
  Public Shared RecordCells As Boolean = False
  Public Shared Macros As New List(Of String)

End Class
