Partial Class frmMCOutput
    Inherits System.Windows.Forms.Form

    Friend WithEvents lstOutputs As Windows.Forms.ListBox
    Friend WithEvents grpOutput As Windows.Forms.GroupBox
    Friend WithEvents lblAddress As Windows.Forms.Label
    Friend WithEvents txtName As Windows.Forms.TextBox
    Friend WithEvents txtLSL As Windows.Forms.TextBox
    Friend WithEvents txtTarget As Windows.Forms.TextBox
    Friend WithEvents txtUSL As Windows.Forms.TextBox
    Friend WithEvents btnOK As Windows.Forms.Button
    Friend WithEvents btnCancel As Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.lstOutputs = New System.Windows.Forms.ListBox()
        Me.grpOutput = New System.Windows.Forms.GroupBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        AddLabel(Me, "Outputs", 12, 9, 160)
        Me.lstOutputs.Location = New System.Drawing.Point(12, 30)
        Me.lstOutputs.Size = New System.Drawing.Size(170, 160)
        Me.lstOutputs.TabIndex = 0
        Me.grpOutput.Location = New System.Drawing.Point(194, 24)
        Me.grpOutput.Size = New System.Drawing.Size(250, 166)
        Me.grpOutput.TabIndex = 1
        Me.grpOutput.Text = "Selected output"
        AddLabel(Me.grpOutput, "Cell", 10, 22, 70)
        Me.lblAddress = AddLabel(Me.grpOutput, "", 86, 22, 150)
        Me.lblAddress.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.txtName = AddTextBox("Name", 46)
        Me.txtLSL = AddTextBox("LSL", 74)
        Me.txtTarget = AddTextBox("Target", 102)
        Me.txtUSL = AddTextBox("USL", 130)
        Me.btnOK.Location = New System.Drawing.Point(288, 200)
        Me.btnOK.Size = New System.Drawing.Size(75, 24)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "OK"
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(369, 200)
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "Cancel"
        Me.AcceptButton = Me.btnOK
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(456, 236)
        Me.Controls.Add(Me.lstOutputs)
        Me.Controls.Add(Me.grpOutput)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Output supplementary data"
        Me.ResumeLayout(False)
    End Sub

    Private Function AddTextBox(ByVal caption As String, ByVal y As Integer) As Windows.Forms.TextBox
        AddLabel(Me.grpOutput, caption, 10, y + 2, 70)
        Dim txt As New System.Windows.Forms.TextBox()
        txt.Location = New System.Drawing.Point(86, y)
        txt.Size = New System.Drawing.Size(150, 20)
        Me.grpOutput.Controls.Add(txt)
        Return txt
    End Function
End Class
