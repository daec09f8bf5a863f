''' <summary>
''' A modal text prompt with its buttons in the chart's dialog language. Cancel gives "".
''' </summary>
Public Class MyInputBox
    ''' <summary>
    ''' Returns the typed text only when OK closes the dialog; Cancel, Escape or closing the window
    ''' gives "", the same value as an empty entry.
    ''' </summary>
    Public Shared Function InputBox2(ByVal language As LANGUAGE, ByVal prompt As String, ByVal title As String, ByVal defaultText As String) As String
        ' Every language other than LANG_ENGLISH gets the Spanish button captions.
        Dim english As Boolean = (language = LANGUAGE.LANG_ENGLISH)
        Using frm As New Form()
            Dim lbl As New Label(), txt As New TextBox()
            Dim btnOk As New Button(), btnCancel As New Button()
            frm.Text = title
            frm.FormBorderStyle = FormBorderStyle.FixedDialog
            frm.StartPosition = FormStartPosition.CenterParent
            frm.MinimizeBox = False
            frm.MaximizeBox = False
            frm.ShowInTaskbar = False
            frm.ClientSize = New Size(360, 110)
            lbl.SetBounds(10, 10, 340, 20)
            lbl.Text = prompt
            txt.SetBounds(10, 35, 340, 20)
            txt.Text = defaultText
            btnOk.SetBounds(190, 72, 75, 25)
            btnOk.Text = If(english, "OK", "Aceptar")
            ' A button with a DialogResult closes the modal form with that result when clicked, so
            ' no click handler is needed.
            btnOk.DialogResult = DialogResult.OK
            btnCancel.SetBounds(275, 72, 75, 25)
            btnCancel.Text = If(english, "Cancel", "Cancelar")
            btnCancel.DialogResult = DialogResult.Cancel
            frm.Controls.AddRange(New Control() {lbl, txt, btnOk, btnCancel})
            ' These make Enter press OK and Escape press Cancel.
            frm.AcceptButton = btnOk
            frm.CancelButton = btnCancel
            ' The text is read here, before Using disposes the form and its controls.
            If frm.ShowDialog() = DialogResult.OK Then Return txt.Text
            Return ""
        End Using
    End Function
End Class
