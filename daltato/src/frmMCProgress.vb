''' <summary>
''' Progress window whose Cancel button sets DialogResult to Cancel and hides the form rather than
''' closing it.
''' </summary>
Public Class frmMCProgress

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

End Class
