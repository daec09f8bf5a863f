<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIddist
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lvFits = New System.Windows.Forms.ListView()
        Me.colDistribution = New System.Windows.Forms.ColumnHeader()
        Me.colAD = New System.Windows.Forms.ColumnHeader()
        Me.colParameters = New System.Windows.Forms.ColumnHeader()
        Me.colFormula = New System.Windows.Forms.ColumnHeader()
        Me.btnCopy = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(776, 20)
        Me.lblInfo.TabIndex = 0
        '
        'lvFits
        '
        Me.lvFits.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvFits.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colDistribution, Me.colAD, Me.colParameters, Me.colFormula})
        Me.lvFits.FullRowSelect = True
        Me.lvFits.HideSelection = False
        Me.lvFits.Location = New System.Drawing.Point(12, 32)
        Me.lvFits.MultiSelect = False
        Me.lvFits.Name = "lvFits"
        Me.lvFits.Size = New System.Drawing.Size(776, 220)
        Me.lvFits.TabIndex = 1
        Me.lvFits.View = System.Windows.Forms.View.Details
        '
        'colDistribution
        '
        Me.colDistribution.Text = "Distribution"
        Me.colDistribution.Width = 85
        '
        'colAD
        '
        Me.colAD.Text = "Anderson-Darling"
        Me.colAD.Width = 105
        '
        'colParameters
        '
        Me.colParameters.Text = "Parameters"
        Me.colParameters.Width = 320
        '
        'colFormula
        '
        Me.colFormula.Text = "Formula"
        Me.colFormula.Width = 250
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.Location = New System.Drawing.Point(588, 262)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(110, 25)
        Me.btnCopy.TabIndex = 2
        Me.btnCopy.Text = "Copy formula"
        Me.btnCopy.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(704, 262)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(84, 25)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmIddist
        '
        Me.AcceptButton = Me.btnCopy
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(800, 299)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lvFits)
        Me.Controls.Add(Me.btnCopy)
        Me.Controls.Add(Me.btnClose)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(500, 250)
        Me.Name = "frmIddist"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Identify distribution"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lvFits As System.Windows.Forms.ListView
    Friend WithEvents colDistribution As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAD As System.Windows.Forms.ColumnHeader
    Friend WithEvents colParameters As System.Windows.Forms.ColumnHeader
    Friend WithEvents colFormula As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnCopy As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
