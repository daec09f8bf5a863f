' Click handlers for a Monte Carlo add-in's ribbon and command bar buttons. The distribution
' buttons write an open worksheet-function call into the active cell and show Excel's function
' wizard so the user can fill in the arguments. The output buttons turn selected cells into
' entries of the shared Outputs list through CreateOutputData and frmMCOutput. The simulation
' button reads its iteration count from whichever iterations box is visible. The options, about,
' online update and feedback buttons each open a modal dialog or message and do nothing else.
Imports AddinExpress.MSO
Imports MonteCarlo

Partial Public Class AddinModule
  Inherits AddinExpress.MSO.ADXAddinModule

#Region " Monte Carlo simulation components "

  Private Sub DefineChiSquare() Handles MCChisquare.OnClick
    Try
      ' Display dialog and insert function in worksheet cell.
      ExcelApp.ActiveCell.Formula = "=CHISQUARERAND("
      ' The wizard is shown after the partial formula is written, so it opens on that function in
      ' the active cell.
      ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
    Catch

    End Try
  End Sub

  Private Sub DefineFdistribution() Handles MCFdistribution.OnClick
    Try
      ' Display dialog and insert function in worksheet cell.
      ExcelApp.ActiveCell.Formula = "=FRAND("
      ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
    Catch

    End Try
  End Sub

  Private Sub DefineStudentT() Handles MCStudentT.OnClick
    Try
      ' Display dialog and insert function in worksheet cell.
      ExcelApp.ActiveCell.Formula = "=STUDENTTRAND("
      ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
    Catch

    End Try
  End Sub

  Private Sub DefineSampleFromRange() Handles MCSampleFromRange.OnClick
    Try
      ' Display dialog and insert function in worksheet cell.
      ExcelApp.ActiveCell.Formula = "=SAMPLEFROMRANGE("
      ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
    Catch

    End Try
  End Sub

  Private Sub DefineRunMacro() Handles MCRunMacro.OnClick
    Try
      ' Display dialog and insert function in worksheet cell.
      ExcelApp.ActiveCell.Formula = "=RUNMACRO("
      ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
    Catch

    End Try
  End Sub

  ''' <summary>
  ''' Several handlers here are wired to both a ribbon control and a command bar control, so either
  ''' surface runs the same code.
  ''' </summary>
  Private Sub AddOutput() Handles MCAddOutput.OnClick, AdxCommandBarAddoutput.Click
    Try
      AddMonteCarloOutput()
    Catch

    End Try
  End Sub

  Private Sub ClearOutput() Handles MCClearOutputList.OnClick, AdxCommandBarClearAll.Click
    Try
      ClearMonteCarloOutputList()
    Catch

    End Try
  End Sub

  Private Sub Options() Handles MCOptions.OnClick, AdxCommandBarOptions.Click
    Try
      Dim frm As New frmMCOptions(ExcelApp)
      frm.ShowDialog()
      frm.Dispose()
    Catch

    End Try
  End Sub

  Private Sub Simulate() Handles MCSimulate.OnClick, AdxCommandBarRunSim.Click
    Try
      ' The ribbon box being visible decides which control holds the count. Text "2.6" passes
      ' IsNumeric and CLng rounds it to 3, while "abc" brings up the prompt instead.
      If MCIterations.Visible Then
        If IsNumeric(MCIterations.Text) Then
          RunMonteCarloSimulation(CLng(MCIterations.Text))
        Else
          MsgBox("Please specify the number of iterations for the simulation.", MsgBoxStyle.Information, My.Application.Info.Title)
        End If
      Else
        If IsNumeric(AdxCommandBarIterations.Text) Then
          RunMonteCarloSimulation(CLng(AdxCommandBarIterations.Text))
        Else
          MsgBox("Please specify the number of iterations for the simulation.", MsgBoxStyle.Information, My.Application.Info.Title)
        End If
      End If
    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Exclamation, My.Application.Info.Title)
    End Try
  End Sub

  Private Sub About() Handles MCAbout.OnClick, AdxCommandBarAbout.Click
    Try
      Dim frm As New MonteCarlo.frmAbout
      frm.Title = My.Application.Info.Title
      frm.Version = String.Format("Version {0}", My.Application.Info.Version.ToString)
      frm.Copyright = My.Application.Info.Copyright
      frm.ShowDialog()
      frm.Dispose()
    Catch

    End Try
  End Sub

  Private Sub UpdateOnline() Handles MCUpdateOnline.OnClick
    Try
      ' Both checks are evaluated, because And does not short-circuit, and both must pass before
      ' any update lookup happens.
      If IsMSINetworkDeployed() And IsMSIUpdatable() Then
        Dim sInstallerMSI As String = CheckForMSIUpdates()
        If Not String.IsNullOrEmpty(sInstallerMSI) Then
          If MsgBox("A new version of the software was detected. Would you like to install the update?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
            ' Builds a browser path under Program Files; the installer location returned above is
            ' passed to it as a quoted argument.
            Dim sProgramPath As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), "Internet Explorer\iexplore.exe")
            CreateProcess("""" & sProgramPath & """" & " """ & sInstallerMSI & """")
            ' The check time is stored only when the user accepts the update or when none is
            ' found; answering No leaves it unchanged.
            My.Settings.CheckForUpdate = Date.Now()
          End If
        Else
          MsgBox("No update of the software could be found.", MsgBoxStyle.Information, My.Application.Info.Title)
          My.Settings.CheckForUpdate = Date.Now()
        End If
      Else
        MsgBox("This version of the software cannot be updated online.", MsgBoxStyle.Information, My.Application.Info.Title)
      End If

    Catch ex As Exception
      MsgBox(ex.Message, MsgBoxStyle.Exclamation, My.Application.Info.Title)
    End Try
  End Sub

  Private Sub SendFeedback() Handles MCSendFeedback.OnClick, AdxCommandBarGiveFeedback.Click
    Try
      Dim frm As New MonteCarlo.frmSendEmail("support@feedback.example")
      frm.Title = My.Application.Info.Title
      frm.Version = String.Format("Version {0}", My.Application.Info.Version.ToString)
      frm.ShowDialog()
      frm.Dispose()
    Catch

    End Try
  End Sub

#End Region

#Region " Monte Carlo simulation functions "

  ''' <summary>
  ''' Add the selected cell to the list and open the output supplementary data form.
  ''' </summary>
  Private Sub AddMonteCarloOutput()
    Try
      ' -1 means CreateOutputData placed the cell at no existing index, so the caller treats the
      ' entry as new.
      Dim outputPosition As Integer = -1
      ' A single selected cell may be added even without a formula after confirmation; a selection
      ' of 2 to 100 cells silently skips cells without formulas.
      If ExcelApp.Selection.Count = 1 Then
        If Not ExcelApp.ActiveCell.HasFormula Then
          If MsgBox("The cell does not contain a formula, add cell anyway?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then
            Exit Sub
          End If
        End If
        Dim Output As MCmain.OutputData = Nothing
        ' Output and outputPosition are filled by CreateOutputData and then handed to the form
        ' together with the shared Outputs list.
        CreateOutputData(ExcelApp.ActiveCell, Output, outputPosition)
        Dim frm As New MonteCarlo.frmMCOutput(Outputs, Output, outputPosition)
        frm.ShowDialog()
        frm.Dispose()
      ElseIf ExcelApp.Selection.Count <= 100 Then
        Dim AllOutput As MCmain.OutputData = Nothing
        For Each Item As Object In ExcelApp.Selection
          If Item.HasFormula Then
            Call CreateOutputData(Item, AllOutput, outputPosition)
            ' Only new entries are appended here, so a cell that already has a position is not
            ' added twice.
            If outputPosition = -1 Then
              Outputs.Add(AllOutput)
            End If
          End If
        Next
        ' The form opens on the last processed output. For example, three new formula cells added
        ' to an empty list leave Count at 3, so index 2 is passed.
        Dim frm As New MonteCarlo.frmMCOutput(Outputs, AllOutput, If(outputPosition = -1, Outputs.Count - 1, outputPosition))
        frm.ShowDialog()
        frm.Dispose()
      Else
        MsgBox("Please select the cell to add as output (maximum 100).", MsgBoxStyle.Information, My.Application.Info.Title)
      End If
    Catch

    End Try
  End Sub

#End Region

End Class
