''' <summary>
''' Edits the simulation options and the random-versus-median calculation mode for a running Excel
''' instance passed to the constructor. Mode radio buttons take effect immediately by setting the
''' XLLRandomNumbers flag and recalculating Excel. Cancel restores the mode captured at load. OK
''' writes the seed and other choices to My.Settings only when the seed text is numeric and fits in
''' an Integer.
''' </summary>
Public Class frmMCOptions
    Private ExcelRef As Excel._Application
    ''' <summary>
    ''' Mode at load time, kept so Cancel can undo mode changes already applied live.
    ''' </summary>
    Private CalcRandomSetting As Boolean

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' IsNumeric accepts text that CInt can't fit, such as "3000000000". That passes this test,
        ' but CInt overflows and the Catch reports a range error.
        If IsNumeric(txtSeedValue.Text) Then
            Try
                My.Settings.SeedValue = CInt(txtSeedValue.Text)
                My.Settings.UseSeed = radioUseOwnSeed.Checked
                My.Settings.ExecuteMacrosAfter = radioExecuteAfter.Checked
                My.Settings.CopySimData = chkCopySimData.Checked
                ' The calculation mode is not saved here, since the radio handlers already applied
                ' it.
                My.Settings.Save()
                Me.Close()
            Catch ex As Exception
                MsgBox("The seed value is outside the valid range", MsgBoxStyle.Information, My.Application.Info.Title)
            End Try
        Else
            MsgBox("The seed value must be an integer", MsgBoxStyle.Information, My.Application.Info.Title)
        End If

    End Sub


    Private Sub frmOptions_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        If XLLRandomNumbers.GenerateRandom Then
            ' Setting Checked can raise the CheckedChanged handler, so opening the form may
            ' recalculate Excel.
            RadioSetToRandom.Checked = True
            CalcRandomSetting = True
        Else
            radioSetToMedian.Checked = True
            CalcRandomSetting = False
        End If

        If My.Settings.UseSeed Then
            radioUseOwnSeed.Checked = True
        Else
            radioUseTimeSeed.Checked = True
        End If

        If My.Settings.ExecuteMacrosAfter Then
            radioExecuteAfter.Checked = True
        Else
            radioExecuteBefore.Checked = True
        End If

        chkCopySimData.Checked = My.Settings.CopySimData
        txtSeedValue.Text = My.Settings.SeedValue.ToString("0")

    End Sub

    Private Sub RadioSetToRandom_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioSetToRandom.CheckedChanged
        Try
            If RadioSetToRandom.Checked = True Then
                XLLRandomNumbers.GenerateRandom = True
                ExcelRef.Calculate()
            End If
        Catch
        End Try
    End Sub

    Private Sub radioSetToMedian_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioSetToMedian.CheckedChanged
        Try
            If radioSetToMedian.Checked = True Then
                XLLRandomNumbers.GenerateRandom = False
                ' Median mode means percentile 0.5.
                XLLRandomNumbers.Percentil = 0.5
                ExcelRef.Calculate()
            End If
        Catch
        End Try
    End Sub

    Private Sub btnSetSeedNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetSeedNow.Click

        If IsNumeric(txtSeedValue.Text) Then
            Try
                ' A fresh MersenneTwister with this seed restarts the sequence, so repeated clicks
                ' reproduce the same draws. The seed is not saved.
                RandomNumbers.RandomGen = New Extreme.Statistics.Random.MersenneTwister(CInt(txtSeedValue.Text))
                ExcelRef.Calculate()
            Catch
                MsgBox("The seed value is outside the valid range", MsgBoxStyle.Information, My.Application.Info.Title)
            End Try
        Else
            MsgBox("The seed value must be an integer", MsgBoxStyle.Information, My.Application.Info.Title)
        End If
    End Sub

    Public Sub New(ByRef Excel As Excel._Application)
        InitializeComponent()
        ExcelRef = Excel
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Recalculates only when the mode actually changed while the form was open.
        If XLLRandomNumbers.GenerateRandom <> CalcRandomSetting Then
            XLLRandomNumbers.GenerateRandom = CalcRandomSetting
            ExcelRef.Calculate()
        End If
        Me.Close()
    End Sub
End Class
