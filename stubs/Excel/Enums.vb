' Stand-in for Excel's interop enums (Microsoft.Office.Interop.Excel): the members the add-in uses, with Excel's values.
Public Enum XlCalculation
    xlCalculationAutomatic = -4105
    xlCalculationManual = -4135
End Enum

Public Enum XlBuiltInDialog
    xlDialogFunctionWizard = 450
End Enum

Public Enum XlCellType
    xlCellTypeLastCell = 11
End Enum

Public Enum XlReferenceStyle
    xlA1 = 1
    xlR1C1 = -4150
End Enum

Public Enum XlApplicationInternational
    xlListSeparator = 5
End Enum

Public Enum XlCVError
    xlErrValue = 2015
End Enum
