' Click handlers for a menu of continuous distributions each start a worksheet formula in the
' active cell, then open an Excel dialog. All eight share the same two steps and differ only in
' the random-number function name they write. Errors from either step are swallowed.
Partial Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

#Region " Singleton Methods "

    Private Sub DefineCauchy() Handles MCCauchy.OnClick
        ' An exception at any step is caught and discarded, so if writing the formula fails the
        ' dialog is never shown.
        Try

            ' The text ends at the open parenthesis, with no arguments or closing bracket.
            ExcelApp.ActiveCell.Formula = "=CAUCHYRAND("

            ' This runs only after the formula is set, so the dialog opens while the cell holds
            ' that unfinished call.
            ExcelApp.Dialogs(450).Show()

        Catch
        End Try
    End Sub

    Private Sub DefineErlang() Handles MCErlang.OnClick
        Try

            ExcelApp.ActiveCell.Formula = "=ERLANGRAND("

            ExcelApp.Dialogs(450).Show()

        Catch
        End Try
    End Sub

    Private Sub DefineExponential() Handles MCExponential.OnClick
        Try

            ExcelApp.ActiveCell.Formula = "=EXPONENTIALRAND("

            ExcelApp.Dialogs(450).Show()

        Catch
        End Try
    End Sub

    Private Sub DefineGamma() Handles MCGamma.OnClick
        Try

            ExcelApp.ActiveCell.Formula = "=GAMMARAND("

            ExcelApp.Dialogs(450).Show()

        Catch
        End Try
    End Sub

    Private Sub DefineGenaralizedPareto() Handles MCGeneralPareto.OnClick
        Try

            ExcelApp.ActiveCell.Formula = "=GENERALIZEDPARETORAND("

            ExcelApp.Dialogs(450).Show()

        Catch
        End Try
    End Sub

    Private Sub DefineGumbel() Handles MCGumbel.OnClick
        Try

            ExcelApp.ActiveCell.Formula = "=GUMBELRAND("

            ExcelApp.Dialogs(450).Show()

        Catch
        End Try
    End Sub

    Private Sub DefineInverseGaussian() Handles MCInverseGaussian.OnClick
        Try

            ExcelApp.ActiveCell.Formula = "=INVERSEGAUSSIANRAND("

            ExcelApp.Dialogs(450).Show()

        Catch
        End Try
    End Sub

    Private Sub DefineLaplace() Handles MCLaplace.OnClick
        Try

            ' This follows the same pattern as each handler above; only the function name changes.
            ExcelApp.ActiveCell.Formula = "=LAPLACERAND("

            ExcelApp.Dialogs(450).Show()

        Catch
        End Try
    End Sub

#End Region
End Class
