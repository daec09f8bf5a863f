' Ribbon button handlers, one per distribution, each start a random-draw worksheet formula in the
' active cell and then open Excel's Function Wizard so the user can enter its arguments. The
' handlers share no state and differ only in the function name they write.
Imports AddinExpress.MSO

Partial Public Class AddinModule
    Inherits ADXAddinModule

    Private Sub DefineBernoulli() Handles MCBernoulli.OnClick
        ' Any exception from either step is caught and discarded, so a failed click shows no
        ' message.
        Try
            ' The formula is left open after the parenthesis; setting it before showing the dialog
            ' gives the wizard a function to complete.
            ExcelApp.ActiveCell.Formula = "=BERNOUILLIRAND("
            ' Show blocks until the user closes the wizard.
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    Private Sub DefineBinomial() Handles MCBinomial.OnClick
        Try
            ExcelApp.ActiveCell.Formula = "=BINOMIALRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    Private Sub DefineGeometric() Handles MCGeometric.OnClick
        Try
            ExcelApp.ActiveCell.Formula = "=GEOMETRICRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    Private Sub DefineNegativeBinomial() Handles MCNegativeBinomial.OnClick
        Try
            ExcelApp.ActiveCell.Formula = "=NEGATIVEBINOMIALRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    Private Sub DefineHyperGeometric() Handles MCHypergeometric.OnClick
        Try
            ExcelApp.ActiveCell.Formula = "=HYPERGEOMETRICRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    Private Sub DefinePoisson() Handles MCPoisson.OnClick
        Try
            ExcelApp.ActiveCell.Formula = "=POISSONRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    Private Sub DefineUserDefined() Handles MCUserDefined.OnClick
        Try
            ExcelApp.ActiveCell.Formula = "=USERDEFINEDRAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Same two steps for the beta formula, the one continuous distribution handled here.
    ''' </summary>
    Private Sub DefineBeta() Handles MCBeta.OnClick
        Try
            ExcelApp.ActiveCell.Formula = "=BETARAND("
            ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
        Catch
        End Try
    End Sub

End Class
