' Ribbon click handlers for eight continuous distributions each start a formula in Excel's active
' cell and pass it to the Function Wizard. The formula holds only the function name and an opening
' parenthesis, so the wizard collects the arguments from the user. Every handler takes the same
' two steps and swallows any exception, so a failed click has no visible effect.
Option Strict Off
Option Explicit On

Partial Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

#Region "Global variables"
#End Region

#Region "Monte Carlo functions"
#Region "Folder: Monte Carlo: Continuous: Define Functions"

    Private Sub DefineLogistic() Handles MCLogistic.OnClick
        ' The empty Catch discards failures from either setting the formula or showing the dialog.
        Try

            ' The formula is set before the dialog opens so that the Function Wizard works on this
            ' unfinished call. It replaces whatever the active cell held before.
            ExcelApp.ActiveCell.Formula = "=LOGISTICRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    Private Sub DefineLoglogistic() Handles MCLoglogistic.OnClick
        Try
            ExcelApp.ActiveCell.Formula = "=LOGLOGISTICRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    Private Sub DefineLognormal() Handles MCLognormal.OnClick
        Try
            ExcelApp.ActiveCell.Formula = "=LOGNORMALRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    Private Sub DefineMaxwell() Handles MCMaxwell.OnClick
        Try
            ExcelApp.ActiveCell.Formula = "=MAXWELLRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    Private Sub DefinePERT() Handles MCPertDistribution.OnClick
        Try
            ExcelApp.ActiveCell.Formula = "=PERTRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    Private Sub DefineRaleigh() Handles MCRaleigh.OnClick
        Try
            ExcelApp.ActiveCell.Formula = "=RALEIGHRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    Private Sub DefineTriangular() Handles MCTriangular.OnClick
        Try
            ExcelApp.ActiveCell.Formula = "=TRIANGULARRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    Private Sub DefineWeibull() Handles MCWeibull.OnClick
        Try
            ' Only the function name in the formula differs from the other handlers.
            ExcelApp.ActiveCell.Formula = "=WEIBULLRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

#End Region
#End Region
End Class
