''' <summary>
''' Shows the simulation results of one output at a time, picked in the combo box, whose items
''' follow OutputList's order so its index picks the output. ShowOutput fills the descriptive
''' statistics, percentile bounds and Anderson-Darling normality test from the output's RunNV, the
''' process capability and defects per million from its limits, and the tornado list from its
''' TornadoEffects. However the dialog closes, it returns OK, or Yes when the caller asked for the
''' simulated data to be copied.
''' </summary>
Public Class frmMCResults
    Friend WithEvents lblOutput As Windows.Forms.Label
    Friend WithEvents cboOutput As Windows.Forms.ComboBox
    Friend WithEvents lblDPMOtotalCaption As Windows.Forms.Label
    Friend WithEvents grpTornado As Windows.Forms.GroupBox
    Friend WithEvents lvTornado As Windows.Forms.ListView
    Friend WithEvents btnClose As Windows.Forms.Button

    Private OutputList As List(Of MCmain.OutputData)
    Private CloseResult As DialogResult

    Public Sub New(ByVal outputs As List(Of MCmain.OutputData), ByVal copySimData As Boolean)
        InitializeComponent()
        OutputList = outputs
        ' Yes tells the caller to copy the simulated data to a worksheet.
        CloseResult = If(copySimData, DialogResult.Yes, DialogResult.OK)
        btnClose.DialogResult = CloseResult
        For Each item As MCmain.OutputData In outputs
            cboOutput.Items.Add(item)
        Next
        lblOutput.Visible = outputs.Count > 1
        cboOutput.Visible = outputs.Count > 1
        ' Selecting index 0 raises SelectedIndexChanged, which shows the first output; with no
        ' outputs nothing is shown.
        If outputs.Count > 0 Then cboOutput.SelectedIndex = 0
    End Sub

    Private Sub frmMCResults_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Closing from the title bar would otherwise return Cancel; resetting it here makes every
        ' way of closing return CloseResult.
        If Me.DialogResult <> CloseResult Then Me.DialogResult = CloseResult
    End Sub

    Private Sub cboOutput_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboOutput.SelectedIndexChanged
        ShowOutput(OutputList(cboOutput.SelectedIndex))
    End Sub

    Private Sub ShowOutput(ByVal output As MCmain.OutputData)
        Dim x As Extreme.Statistics.NumericalVariable = output.RunNV
        Dim f As String = output.NumberFormat
        ' n is also the divisor for the defect counts below.
        Dim n As Integer = x.Length
        Dim mean As Double = x.Mean
        Dim sd As Double = x.StandardDeviation
        grpTornado.Text = "Sensitivity of " & output.Name
        lblN.Text = n.ToString
        lblMean.Text = MCmain.FormatValue(mean, f)
        lblStdev.Text = MCmain.FormatValue(sd, f)
        lblVariance.Text = MCmain.FormatValue(x.Variance, f)
        lblMinimum.Text = MCmain.FormatValue(x.Minimum, f)
        lbl1stQuartile.Text = MCmain.FormatValue(x.GetPercentile(25), f)
        lblMedian.Text = MCmain.FormatValue(x.Median, f)
        lbl3rdQuartile.Text = MCmain.FormatValue(x.GetPercentile(75), f)
        lblMaximum.Text = MCmain.FormatValue(x.Maximum, f)
        lblSkewness.Text = x.Skewness.ToString("0.000")
        lblKurtosis.Text = x.Kurtosis.ToString("0.000")
        ' Each bound pair encloses the central 90%, 95% or 99% of the simulated values.
        lblLowerBound90.Text = MCmain.FormatValue(x.GetPercentile(5), f)
        lblUpperBound90.Text = MCmain.FormatValue(x.GetPercentile(95), f)
        lblLowerBound95.Text = MCmain.FormatValue(x.GetPercentile(2.5), f)
        lblUpperBound95.Text = MCmain.FormatValue(x.GetPercentile(97.5), f)
        lblLowerBound99.Text = MCmain.FormatValue(x.GetPercentile(0.5), f)
        lblUpperBound99.Text = MCmain.FormatValue(x.GetPercentile(99.5), f)
        lblAD.Text = x.AndersonDarlingStatistic.ToString("0.000")
        lblPvalue.Text = x.AndersonDarlingPValue.ToString("0.000")

        Const NA As String = "N/A"
        ' Unset limits show N/A rather than a number.
        lblTarget.Text = If(output.Target.HasValue, MCmain.FormatValue(output.Target.Value, f), NA)
        lblUSL.Text = If(output.USL.HasValue, MCmain.FormatValue(output.USL.Value, f), NA)
        ' Cp needs both limits; Cpk takes the nearer of the limits that are set.
        lblCp.Text = If(output.LSL.HasValue And output.USL.HasValue, ((output.USL.Value - output.LSL.Value) / (6 * sd)).ToString("0.00"), NA)
        Dim cpk As Double? = Nothing
        If output.USL.HasValue Then cpk = (output.USL.Value - mean) / (3 * sd)
        ' With only USL the upper term stands; with only LSL the infinity default leaves the lower
        ' term. Example: mean 14, sd 1, LSL 10 and USL 16 give min(0.67, 1.33) = 0.67.
        If output.LSL.HasValue Then cpk = Math.Min(If(cpk, Double.PositiveInfinity), (mean - output.LSL.Value) / (3 * sd))
        lblCpk.Text = If(cpk.HasValue, cpk.Value.ToString("0.00"), NA)
        ' Defects per million are counted from the simulated values outside the limits.
        Dim values As Double() = x.ToArray
        Dim below As Double = 0
        Dim above As Double = 0
        ' Example: 3 of 2000 values below LSL give 3 × 1,000,000 / 2000 = 1500; an unset limit
        ' adds 0 to the total.
        If output.LSL.HasValue Then below = values.Count(Function(v) v < output.LSL.Value) * 1000000.0 / n
        If output.USL.HasValue Then above = values.Count(Function(v) v > output.USL.Value) * 1000000.0 / n
        lblDPMOLSL.Text = If(output.LSL.HasValue, below.ToString("0"), NA)
        lblDPMOUSL.Text = If(output.USL.HasValue, above.ToString("0"), NA)
        lblDPMOtotal.Text = If(output.LSL.HasValue Or output.USL.HasValue, (below + above).ToString("0"), NA)

        lvTornado.Items.Clear()
        ' The largest swing between the 2.5% and 97.5% changes comes first, whatever its sign;
        ' both changes are shown in the output's number format.
        For Each t As MCmain.TornadoData In output.TornadoEffects.OrderByDescending(Function(d) Math.Abs(d.High - d.Low))
            lvTornado.Items.Add(New ListViewItem(New String() {t.CellName, MCmain.FormatValue(t.Low, f), MCmain.FormatValue(t.High, f), If(t.NonLinear, "Yes", "No")}))
        Next
    End Sub

#Region " Layout "

    Private Sub InitializeComponent()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.grpTornado = New System.Windows.Forms.GroupBox()
        Me.cboOutput = New System.Windows.Forms.ComboBox()
        Me.lvTornado = New System.Windows.Forms.ListView()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        Me.lblOutput = AddLabel(Me, "Output", 12, 15, 60)
        Me.cboOutput.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOutput.Location = New System.Drawing.Point(76, 12)
        Me.cboOutput.Size = New System.Drawing.Size(300, 21)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 42)
        Me.GroupBox1.Size = New System.Drawing.Size(250, 262)
        Me.GroupBox1.Text = "Descriptive statistics"
        Me.Label1 = AddLabel(Me.GroupBox1, "N", 10, 22, 110)
        Me.Label2 = AddLabel(Me.GroupBox1, "Mean", 10, 42, 110)
        Me.Label3 = AddLabel(Me.GroupBox1, "Standard deviation", 10, 62, 110)
        Me.Label4 = AddLabel(Me.GroupBox1, "Variance", 10, 82, 110)
        Me.Label5 = AddLabel(Me.GroupBox1, "Minimum", 10, 102, 110)
        Me.Label6 = AddLabel(Me.GroupBox1, "1st quartile", 10, 122, 110)
        Me.Label7 = AddLabel(Me.GroupBox1, "Median", 10, 142, 110)
        Me.Label8 = AddLabel(Me.GroupBox1, "3rd quartile", 10, 162, 110)
        Me.Label9 = AddLabel(Me.GroupBox1, "Maximum", 10, 182, 110)
        Me.Label10 = AddLabel(Me.GroupBox1, "Skewness", 10, 202, 110)
        Me.Label11 = AddLabel(Me.GroupBox1, "Kurtosis", 10, 222, 110)
        Me.lblN = AddLabel(Me.GroupBox1, "", 130, 22, 110)
        Me.lblMean = AddLabel(Me.GroupBox1, "", 130, 42, 110)
        Me.lblStdev = AddLabel(Me.GroupBox1, "", 130, 62, 110)
        Me.lblVariance = AddLabel(Me.GroupBox1, "", 130, 82, 110)
        Me.lblMinimum = AddLabel(Me.GroupBox1, "", 130, 102, 110)
        Me.lbl1stQuartile = AddLabel(Me.GroupBox1, "", 130, 122, 110)
        Me.lblMedian = AddLabel(Me.GroupBox1, "", 130, 142, 110)
        Me.lbl3rdQuartile = AddLabel(Me.GroupBox1, "", 130, 162, 110)
        Me.lblMaximum = AddLabel(Me.GroupBox1, "", 130, 182, 110)
        Me.lblSkewness = AddLabel(Me.GroupBox1, "", 130, 202, 110)
        Me.lblKurtosis = AddLabel(Me.GroupBox1, "", 130, 222, 110)
        Me.GroupBox2.Location = New System.Drawing.Point(274, 42)
        Me.GroupBox2.Size = New System.Drawing.Size(334, 116)
        Me.GroupBox2.Text = "Bounds and normality"
        Me.Label13 = AddLabel(Me.GroupBox2, "90% bounds", 10, 22, 100)
        Me.Label18 = AddLabel(Me.GroupBox2, "95% bounds", 10, 42, 100)
        Me.Label21 = AddLabel(Me.GroupBox2, "99% bounds", 10, 62, 100)
        Me.Label15 = AddLabel(Me.GroupBox2, "Anderson-Darling", 10, 88, 100)
        Me.Label16 = AddLabel(Me.GroupBox2, "p-value", 200, 88, 50)
        Me.lblLowerBound90 = AddLabel(Me.GroupBox2, "", 110, 22, 100)
        Me.lblUpperBound90 = AddLabel(Me.GroupBox2, "", 220, 22, 100)
        Me.lblLowerBound95 = AddLabel(Me.GroupBox2, "", 110, 42, 100)
        Me.lblUpperBound95 = AddLabel(Me.GroupBox2, "", 220, 42, 100)
        Me.lblLowerBound99 = AddLabel(Me.GroupBox2, "", 110, 62, 100)
        Me.lblUpperBound99 = AddLabel(Me.GroupBox2, "", 220, 62, 100)
        Me.lblAD = AddLabel(Me.GroupBox2, "", 110, 88, 70)
        Me.lblPvalue = AddLabel(Me.GroupBox2, "", 250, 88, 70)
        Me.GroupBox3.Location = New System.Drawing.Point(274, 166)
        Me.GroupBox3.Size = New System.Drawing.Size(334, 138)
        Me.GroupBox3.Text = "Process capability"
        Me.Label24 = AddLabel(Me.GroupBox3, "Target", 10, 22, 50)
        Me.Label27 = AddLabel(Me.GroupBox3, "USL", 10, 42, 50)
        Me.Label28 = AddLabel(Me.GroupBox3, "Cp", 10, 62, 50)
        Me.Label12 = AddLabel(Me.GroupBox3, "Cpk", 10, 82, 50)
        Me.Label42 = AddLabel(Me.GroupBox3, "DPM < LSL", 170, 22, 80)
        Me.Label43 = AddLabel(Me.GroupBox3, "DPM > USL", 170, 42, 80)
        Me.lblDPMOtotalCaption = AddLabel(Me.GroupBox3, "DPM total", 170, 62, 80)
        Me.lblTarget = AddLabel(Me.GroupBox3, "", 60, 22, 90)
        Me.lblUSL = AddLabel(Me.GroupBox3, "", 60, 42, 90)
        Me.lblCp = AddLabel(Me.GroupBox3, "", 60, 62, 90)
        Me.lblCpk = AddLabel(Me.GroupBox3, "", 60, 82, 90)
        Me.lblDPMOLSL = AddLabel(Me.GroupBox3, "", 250, 22, 74)
        Me.lblDPMOUSL = AddLabel(Me.GroupBox3, "", 250, 42, 74)
        Me.lblDPMOtotal = AddLabel(Me.GroupBox3, "", 250, 62, 74)
        Me.grpTornado.Location = New System.Drawing.Point(12, 312)
        Me.grpTornado.Size = New System.Drawing.Size(596, 160)
        Me.lvTornado.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvTornado.View = System.Windows.Forms.View.Details
        Me.lvTornado.FullRowSelect = True
        Me.lvTornado.Columns.Add("Random cell", 220)
        Me.lvTornado.Columns.Add("Change at 2.5%", 120, System.Windows.Forms.HorizontalAlignment.Right)
        Me.lvTornado.Columns.Add("Change at 97.5%", 120, System.Windows.Forms.HorizontalAlignment.Right)
        Me.lvTornado.Columns.Add("Non-linear", 90)
        Me.grpTornado.Controls.Add(Me.lvTornado)
        Me.btnClose.Location = New System.Drawing.Point(533, 482)
        Me.btnClose.Size = New System.Drawing.Size(75, 24)
        Me.btnClose.Text = "Close"
        Me.AcceptButton = Me.btnClose
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(620, 518)
        Me.Controls.Add(Me.cboOutput)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.grpTornado)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Simulation results"
        Me.ResumeLayout(False)
    End Sub

#End Region

End Class
