<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMCOptions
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMCOptions))
        Me.btnOK = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.grpRandom = New System.Windows.Forms.GroupBox()
        Me.btnSetSeedNow = New System.Windows.Forms.Button()
        Me.txtSeedValue = New System.Windows.Forms.TextBox()
        Me.radioUseOwnSeed = New System.Windows.Forms.RadioButton()
        Me.radioUseTimeSeed = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.radioSetToMedian = New System.Windows.Forms.RadioButton()
        Me.RadioSetToRandom = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.radioExecuteBefore = New System.Windows.Forms.RadioButton()
        Me.radioExecuteAfter = New System.Windows.Forms.RadioButton()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chkCopySimData = New System.Windows.Forms.CheckBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpRandom.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(342, 238)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 24)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        '
        'grpRandom
        '
        Me.grpRandom.Controls.Add(Me.btnSetSeedNow)
        Me.grpRandom.Controls.Add(Me.txtSeedValue)
        Me.grpRandom.Controls.Add(Me.radioUseOwnSeed)
        Me.grpRandom.Controls.Add(Me.radioUseTimeSeed)
        Me.grpRandom.Controls.Add(Me.Label1)
        Me.grpRandom.Location = New System.Drawing.Point(12, 82)
        Me.grpRandom.Name = "grpRandom"
        Me.grpRandom.Size = New System.Drawing.Size(240, 108)
        Me.grpRandom.TabIndex = 0
        Me.grpRandom.TabStop = False
        Me.grpRandom.Text = "Random number generator"
        '
        'btnSetSeedNow
        '
        Me.btnSetSeedNow.Location = New System.Drawing.Point(123, 78)
        Me.btnSetSeedNow.Name = "btnSetSeedNow"
        Me.btnSetSeedNow.Size = New System.Drawing.Size(111, 24)
        Me.btnSetSeedNow.TabIndex = 3
        Me.btnSetSeedNow.Text = "Set seed  now"
        Me.btnSetSeedNow.UseVisualStyleBackColor = True
        '
        'txtSeedValue
        '
        Me.txtSeedValue.Location = New System.Drawing.Point(6, 81)
        Me.txtSeedValue.Name = "txtSeedValue"
        Me.txtSeedValue.Size = New System.Drawing.Size(111, 20)
        Me.txtSeedValue.TabIndex = 2
        '
        'radioUseOwnSeed
        '
        Me.radioUseOwnSeed.AutoSize = True
        Me.radioUseOwnSeed.Location = New System.Drawing.Point(6, 42)
        Me.radioUseOwnSeed.Name = "radioUseOwnSeed"
        Me.radioUseOwnSeed.Size = New System.Drawing.Size(209, 17)
        Me.radioUseOwnSeed.TabIndex = 1
        Me.radioUseOwnSeed.Text = "Use fixed seed each simulation start-up"
        Me.radioUseOwnSeed.UseVisualStyleBackColor = True
        '
        'radioUseTimeSeed
        '
        Me.radioUseTimeSeed.AutoSize = True
        Me.radioUseTimeSeed.Location = New System.Drawing.Point(6, 19)
        Me.radioUseTimeSeed.Name = "radioUseTimeSeed"
        Me.radioUseTimeSeed.Size = New System.Drawing.Size(184, 17)
        Me.radioUseTimeSeed.TabIndex = 0
        Me.radioUseTimeSeed.Text = "Use a time-dependent seed value"
        Me.radioUseTimeSeed.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 65)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Seed value"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.radioSetToMedian)
        Me.GroupBox1.Controls.Add(Me.RadioSetToRandom)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 196)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(240, 66)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Random number formulas"
        '
        'radioSetToMedian
        '
        Me.radioSetToMedian.AutoSize = True
        Me.radioSetToMedian.Location = New System.Drawing.Point(6, 42)
        Me.radioSetToMedian.Name = "radioSetToMedian"
        Me.radioSetToMedian.Size = New System.Drawing.Size(119, 17)
        Me.radioSetToMedian.TabIndex = 1
        Me.radioSetToMedian.Text = "Set to median value"
        Me.radioSetToMedian.UseVisualStyleBackColor = True
        '
        'RadioSetToRandom
        '
        Me.RadioSetToRandom.AutoSize = True
        Me.RadioSetToRandom.Location = New System.Drawing.Point(6, 19)
        Me.RadioSetToRandom.Name = "RadioSetToRandom"
        Me.RadioSetToRandom.Size = New System.Drawing.Size(179, 17)
        Me.RadioSetToRandom.TabIndex = 0
        Me.RadioSetToRandom.Text = "Set to generate random numbers"
        Me.RadioSetToRandom.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.radioExecuteBefore)
        Me.GroupBox2.Controls.Add(Me.radioExecuteAfter)
        Me.GroupBox2.Location = New System.Drawing.Point(258, 82)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(240, 66)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Macros"
        '
        'radioExecuteBefore
        '
        Me.radioExecuteBefore.AutoSize = True
        Me.radioExecuteBefore.Location = New System.Drawing.Point(6, 42)
        Me.radioExecuteBefore.Name = "radioExecuteBefore"
        Me.radioExecuteBefore.Size = New System.Drawing.Size(193, 17)
        Me.radioExecuteBefore.TabIndex = 1
        Me.radioExecuteBefore.Text = "Execute before calculating formulas"
        Me.radioExecuteBefore.UseVisualStyleBackColor = True
        '
        'radioExecuteAfter
        '
        Me.radioExecuteAfter.AutoSize = True
        Me.radioExecuteAfter.Location = New System.Drawing.Point(6, 19)
        Me.radioExecuteAfter.Name = "radioExecuteAfter"
        Me.radioExecuteAfter.Size = New System.Drawing.Size(184, 17)
        Me.radioExecuteAfter.TabIndex = 6
        Me.radioExecuteAfter.Text = "Execute after calculating formulas"
        Me.radioExecuteAfter.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(423, 238)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkCopySimData
        '
        Me.chkCopySimData.AutoSize = True
        Me.chkCopySimData.Location = New System.Drawing.Point(264, 154)
        Me.chkCopySimData.Name = "chkCopySimData"
        Me.chkCopySimData.Size = New System.Drawing.Size(196, 17)
        Me.chkCopySimData.TabIndex = 6
        Me.chkCopySimData.Text = "Copy simulation data to a worksheet"
        Me.chkCopySimData.UseVisualStyleBackColor = True
        '
        'frmMCOptions
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(510, 274)
        Me.Controls.Add(Me.chkCopySimData)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.grpRandom)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMCOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Monte Carlo options"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpRandom.ResumeLayout(False)
        Me.grpRandom.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents grpRandom As System.Windows.Forms.GroupBox
    Friend WithEvents txtSeedValue As System.Windows.Forms.TextBox
    Friend WithEvents radioUseOwnSeed As System.Windows.Forms.RadioButton
    Friend WithEvents radioUseTimeSeed As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents radioSetToMedian As System.Windows.Forms.RadioButton
    Friend WithEvents RadioSetToRandom As System.Windows.Forms.RadioButton
    Friend WithEvents btnSetSeedNow As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents radioExecuteBefore As System.Windows.Forms.RadioButton
    Friend WithEvents radioExecuteAfter As System.Windows.Forms.RadioButton
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents chkCopySimData As System.Windows.Forms.CheckBox
End Class
