' Runs a Monte Carlo simulation over the active Excel workbook and collects the values of the
' cells listed in Outputs. RunMonteCarloSimulation switches Excel to manual calculation. It has
' XLLRandomNumbers record which cells and macros take part in one recalculation, then moves each
' recorded cell to its 2.5% and 97.5% percentile to build tornado effects, and finally
' recalculates once per iteration with random generation on. CalculateAndExecuteMacros and
' ExecuteMacros drive each recalculation. StoreCalcMode, ProgressWindow and the XLLRandomNumbers
' flags are shared state, and the simulation's exit paths call ExitSimulationMode to restore them.
' Results go to frmMCResults, and AddSimDataWorksheet can copy them to a new sheet.
Imports VB = Microsoft.VisualBasic
Imports AddinExpress.MSO
Imports MonteCarlo


Partial Public Class AddinModule
    Inherits ADXAddinModule

    ''' <summary>
    ''' Looks a cell up in Outputs by its "Sheet!A1" text built from the active sheet. A match
    ''' returns the stored entry and its position. Otherwise it returns a new OutputData with Index
    ''' -1, which is not yet in the list. Any error is swallowed, leaving output and Index as the
    ''' caller passed them.
    ''' </summary>
    Private Sub CreateOutputData(ByRef Cell As Excel.Range, ByRef output As MCmain.OutputData, ByRef Index As Integer)
        Try
            Dim FullName As String = ""
            Dim found As Boolean = False

            Try
                ' Reading Cell.Name throws when the cell has no defined name, so the catch falls
                ' back to text such as "Sheet1!B5".
                FullName = Cell.Name.NameLocal
            Catch
                FullName = (ExcelApp.ActiveSheet.Name & "!" & Cell.Address.Replace("$", ""))
            End Try

            If Outputs.Count > 0 Then
                Dim Sheetcell As String = (ExcelApp.ActiveSheet.name & "!" & Cell.Address(0, 0).Replace("$", ""))
                Dim icount As Integer = 0
                ' The search stops at the first match, leaving icount one past it, hence icount -
                ' 1 below.
                While icount < Outputs.Count And Not found
                    found = (Outputs.Item(icount).Address = Sheetcell)
                    icount += 1
                End While
                If found Then
                    output = Outputs.Item(icount - 1)
                    Index = icount - 1
                Else
                    output = New MCmain.OutputData
                    output.Address = ExcelApp.ActiveSheet.name & "!" & Cell.Address(0, 0).Replace("$", "")
                    output.Name = FullName
                    output.Cell = Cell
                    output.NumberFormat = Cell.NumberFormat.ToString
                    Index = -1
                End If
            Else
                output = New MCmain.OutputData
                output.Address = ExcelApp.ActiveSheet.name & "!" & Cell.Address(0, 0).Replace("$", "")
                output.Name = FullName
                output.Cell = Cell
                output.NumberFormat = Cell.NumberFormat.ToString
                Index = -1
            End If
        Catch
        End Try
    End Sub

    Private Sub ClearMonteCarloOutputList()
        Try
            ' The list is cleared only when the user confirms with OK.
            If MsgBox("Clear the list of output cells?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, My.Application.Info.Title) = MsgBoxResult.Ok Then
                Outputs.Clear()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Every exit path that has changed Excel settings goes through ExitSimulationMode. The catch
    ''' shows a generic message for any failure.
    ''' </summary>
    Private Sub RunMonteCarloSimulation(ByVal Iterations As Long)
        Try
            If Outputs.Count > 0 Then
                Dim iCount As Long
                Dim Total As Long
                Dim LastTime As Long

                Dim watch As Stopwatch
                watch = New Stopwatch

                ' The current calculation mode is saved first so ExitSimulationMode can put it
                ' back.
                StoreCalcMode = ExcelApp.Calculation
                Dim NonNumericCells As String = ""

                ProgressWindow = New frmMCProgress
                ExcelApp.Calculation = Excel.XlCalculation.xlCalculationManual
                ExcelApp.ScreenUpdating = False
                ExcelApp.EnableEvents = False

                'Initialize random number generator
                If My.Settings.UseSeed = True And IsNumeric(My.Settings.SeedValue) Then
                    ' Seeding only when the setting is on and numeric lets repeated runs reproduce
                    ' the same draws.
                    RandomNumbers.SetRandomSeed(My.Settings.SeedValue)
                End If

                'Start stopwatch
                watch.Reset()
                watch.Start()
                'Identify cells with random numbers
                XLLRandomNumbers.Cells.Clear()
                ' With GenerateRandom off and RecordCells on, the single Calculate below fills
                ' Cells and Macros, which every later loop depends on.
                XLLRandomNumbers.Macros.Clear()
                XLLRandomNumbers.GenerateRandom = False
                XLLRandomNumbers.RecordCells = True
                ExcelApp.Calculate()
                XLLRandomNumbers.RecordCells = False
                Dim i As Integer
                ' Walks backwards so RemoveAt does not shift entries not yet visited. Only
                ' adjacent duplicate addresses are removed, and lists of zero or one entry skip
                ' the loop.
                For i = XLLRandomNumbers.Cells.Count - 1 To 1 Step -1
                    If XLLRandomNumbers.Cells(i).Address = XLLRandomNumbers.Cells(i - 1).Address Then XLLRandomNumbers.Cells.RemoveAt(i)
                Next
                ' Sorting puts equal macro names next to each other, so the backward pass removes
                ' every duplicate.
                XLLRandomNumbers.Macros.Sort()
                Dim j As Integer
                For j = XLLRandomNumbers.Macros.Count - 1 To 1 Step -1
                    If XLLRandomNumbers.Macros(j) = XLLRandomNumbers.Macros(j - 1) Then XLLRandomNumbers.Macros.RemoveAt(j)
                Next
                ExecuteMacros()
                ' When macros run before calculation, one more Calculate makes the baseline
                ' reflect their effects.
                If My.Settings.ExecuteMacrosAfter = False Then ExcelApp.Calculate()
                iCount = 1
                ' Each random cell costs two recalculations and is weighted as 5.2 progress units.
                ' For example, 1000 iterations and 3 cells give 1000 + 15.6 + 1 = 1016.6, stored
                ' as 1017.
                Total = Iterations + 5.2 * XLLRandomNumbers.Cells.Count + 1
                ProgressWindow.ProgressBar.Value = 100 * (iCount / Total)
                ' Date ticks are 100 ns, so 10000 times a millisecond count is a time of day that
                ' formats as HH:mm:ss.
                ProgressWindow.lblTimeLeft.Text = (New Date(10000.0 * (watch.ElapsedMilliseconds * (Total - 1))).ToString("HH:mm:ss") & " left")
                ProgressWindow.Show(ExcelWindow)
                ProgressWindow.Refresh()
                System.Windows.Forms.Application.DoEvents()
                LastTime = watch.ElapsedMilliseconds

                'Calculate 2.5% & 97.5% results for each simulation and find non-linear effects
                Dim v1(Outputs.Count) As Double
                Dim v2(Outputs.Count) As Double
                Dim NormalValue(Outputs.Count) As Double
                Dim NonLinear(Outputs.Count) As Boolean
                ' NormalValue keeps each output's value from the non-random calculation as the
                ' reference for tornado offsets.
                For i = 0 To Outputs.Count - 1
                    If IsNumeric(Outputs.Item(i).Cell.Value) Then
                        NormalValue(i) = Outputs.Item(i).Cell.Value
                    Else
                        NonNumericCells &= ("'" & Outputs.Item(i).Name & "', ")
                    End If
                    Outputs.Item(i).TornadoEffects.Clear()
                    Outputs.Item(i).Run.Clear()
                    Outputs.Item(i).Name = Outputs.Item(i).Name
                Next

                ' Any non-numeric output aborts before the sensitivity pass. The trailing ", " is
                ' cut from the list shown.
                If NonNumericCells <> "" Then
                    MsgBox("The output function(s) in " & NonNumericCells.Substring(0, NonNumericCells.Length - 2) & " produce(s) non-numeric output. Please revise your model and/or list of outputs.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    ExitSimulationMode()
                    Exit Sub
                End If

                ' FlipCell picks one recorded cell and Percentil sets its value for the
                ' recalculation. A non-numeric result falls back to NormalValue, giving a zero
                ' offset.
                For i = 0 To XLLRandomNumbers.Cells.Count - 1
                    XLLRandomNumbers.FlipCell = i
                    XLLRandomNumbers.Percentil = 0.025
                    CalculateAndExecuteMacros()
                    For j = 0 To Outputs.Count - 1
                        If IsNumeric(Outputs.Item(j).Cell.Value) Then
                            v1(j) = Outputs.Item(j).Cell.Value
                        Else
                            v1(j) = NormalValue(j)
                        End If
                    Next
                    XLLRandomNumbers.Percentil = 0.975
                    CalculateAndExecuteMacros()
                    ' Progress after cell i is 1 + 5.2(i+1). For i = 2 this is 16.6, stored as 17
                    ' in the Long.
                    iCount = 1 + Math.Round(5.2 * (i + 1), 1)
                    For j = 0 To Outputs.Count - 1
                        If IsNumeric(Outputs.Item(j).Cell.Value) Then
                            v2(j) = Outputs.Item(j).Cell.Value
                        Else
                            v2(j) = NormalValue(j)
                        End If
                    Next
                    For j = 0 To Outputs.Count - 1
                        ' An output is non-linear when the baseline lies above both ends or below
                        ' both. For example, baseline 10 with ends 12 and 11 is non-linear.
                        NonLinear(j) = ((NormalValue(j) > v2(j)) And (NormalValue(j) > v1(j))) Or ((NormalValue(j) < v2(j)) And (NormalValue(j) < v1(j)))
                        ' Only cells that move an output get an entry. Low and High are offsets:
                        ' baseline 100 with ends 90 and 115 gives Low -10 and High 15.
                        If (v2(j) <> NormalValue(j) Or v1(j) <> NormalValue(j)) Then

                            Dim NewTornadoData As New MCmain.TornadoData
                            NewTornadoData.Cell = XLLRandomNumbers.Cells(i).Address
                            NewTornadoData.CellName = ShortCellRef(CheckNameLocal(XLLRandomNumbers.Cells(i).Address))
                            NewTornadoData.NumberFormat = XLLRandomNumbers.Cells(i).NumberFormat
                            NewTornadoData.Low = v1(j) - NormalValue(j)
                            NewTornadoData.High = v2(j) - NormalValue(j)
                            NewTornadoData.NonLinear = NonLinear(j)
                            Outputs.Item(j).TornadoEffects.Add(NewTornadoData)
                        End If
                    Next
                    ' The window refreshes at most every 500 ms. DoEvents lets a Cancel click set
                    ' DialogResult before it is checked.
                    If watch.ElapsedMilliseconds - LastTime > 500 Then
                        ProgressWindow.ProgressBar.Value = 100 * (iCount / Total)
                        ' Remaining time is elapsed × Total / iCount minus elapsed.
                        ProgressWindow.lblTimeLeft.Text = (New Date(10000.0 * CLng(watch.ElapsedMilliseconds * (Total / iCount) - watch.ElapsedMilliseconds)).ToString("HH:mm:ss") & " left")
                        ProgressWindow.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                        If ProgressWindow.DialogResult = Windows.Forms.DialogResult.Cancel Then
                            ExitSimulationMode()
                            Exit Sub
                        End If
                        LastTime = watch.ElapsedMilliseconds
                    End If
                Next
                ' From here the random cells draw fresh values on every recalculation.
                XLLRandomNumbers.GenerateRandom = True
                Dim FirstError As Boolean = True

                'Run Monte Carlo simulation
                Dim iteration As Long
                For iteration = 0 To Iterations - 1
                    CalculateAndExecuteMacros()
                    iCount += 1
                    ' On the first non-numeric output, the value just added to each earlier output
                    ' is removed and later outputs are skipped. This keeps all Run lists the same
                    ' length, counting valid iterations only.
                    For j = 0 To Outputs.Count - 1
                        If IsNumeric(Outputs.Item(j).Cell.Value) Then
                            Dim NewData As Double
                            Try
                                NewData = Outputs.Item(j).Cell.Value
                                Outputs.Item(j).Run.Add(NewData)
                            Catch
                            End Try
                        Else
                            NonNumericCells = Outputs.Item(j).Name
                            Dim k As Integer
                            For k = 0 To j - 1
                                Outputs.Item(k).Run.RemoveAt(Outputs.Item(k).Run.Count - 1)
                            Next
                            Exit For
                        End If

                    Next

                    If watch.ElapsedMilliseconds - LastTime > 500 Then
                        ' Output 0's count equals the number of valid iterations. Below 90% valid,
                        ' the run aborts (for example, 850 of 1000). Any shortfall asks the user
                        ' once, tracked by FirstError. Both checks run only at the 500 ms
                        ' checkpoints.
                        If Outputs.Item(0).Run.Count / (iteration + 1) < 0.9 Then
                            MsgBox("The output function in cell '" & NonNumericCells & "' produces non-numeric output. Please revise your model.", MsgBoxStyle.Information, My.Application.Info.Title)
                            ExitSimulationMode()
                            Exit Sub
                        ElseIf Outputs.Item(0).Run.Count < (iteration + 1) And FirstError Then
                            If MsgBox("The output function in cell '" & NonNumericCells & "' produces sporadic non-numeric output. Do you want to continue and record valid results only?" _
                                    , MsgBoxStyle.YesNo + MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.No Then
                                ExitSimulationMode()
                                Exit Sub
                            Else
                                FirstError = False
                            End If
                        End If
                        ' Events and screen updating are briefly re-enabled so Excel can repaint,
                        ' then switched off again for speed.
                        ExcelApp.EnableEvents = True
                        ExcelApp.ScreenUpdating = True
                        System.Windows.Forms.Application.DoEvents()
                        ExcelApp.ScreenUpdating = False
                        ExcelApp.EnableEvents = False
                        ProgressWindow.ProgressBar.Value = 100 * (iCount / Total)
                        ProgressWindow.lblTimeLeft.Text = (New Date(10000.0 * CLng(watch.ElapsedMilliseconds * (Total / iCount) - watch.ElapsedMilliseconds)).ToString("HH:mm:ss") & " left")
                        ProgressWindow.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                        If ProgressWindow.DialogResult = Windows.Forms.DialogResult.Cancel Then
                            ExitSimulationMode()
                            Exit Sub
                        End If
                        LastTime = watch.ElapsedMilliseconds
                    End If
                Next

                ProgressWindow.ProgressBar.Value = 100
                ProgressWindow.lblTimeLeft.Text = "0 seconds left"
                ProgressWindow.Close()

                ExitSimulationMode()
                ' Runs backwards because RemoveAt shifts later items. Outputs with fewer than 10
                ' valid values are dropped. The rest move into a NumericalVariable and the raw
                ' list is cleared.
                For j = Outputs.Count - 1 To 0 Step -1
                    If Outputs.Item(j).Run.Count >= 10 Then
                        Outputs.Item(j).RunNV = New Extreme.Statistics.NumericalVariable(Outputs.Item(j).Run.ToArray)
                        Outputs.Item(j).Run.Clear()
                    Else
                        Outputs.RemoveAt(j)
                    End If
                Next
                If Outputs.Count = 0 Then
                    MsgBox("No valid data set generated during simulation. Please revise your model.", MsgBoxStyle.Information, My.Application.Info.Title)
                Else
                    Dim RF As Windows.Forms.Form
                    RF = New frmMCResults(Outputs, My.Settings.CopySimData)
                    RF.ShowDialog()
                    ' The results form returning Yes is what triggers copying the data to a
                    ' worksheet.
                    If RF.DialogResult = Windows.Forms.DialogResult.Yes Then AddSimDataWorksheet()
                End If
            Else
                MsgBox("At least one output cell must be specified before running the simulation.", MsgBoxStyle.Information, My.Application.Info.Title)
            End If
        Catch
            MsgBox("Simulation error, please revise your model.", MsgBoxStyle.Information, My.Application.Info.Title)
            ExitSimulationMode()
        End Try
    End Sub

    ''' <summary>
    ''' Writes one column per output, with its name in row 1 and values from row 2. It requires at
    ''' least 10 values in the first output. Calculation mode and display settings are saved and
    ''' restored around the copy.
    ''' </summary>
    Private Sub AddSimDataWorksheet()
        Try
            If Outputs.Count > 0 Then
                If Outputs.Item(0).RunNV.Length >= 10 Then
                    Dim i As Integer
                    Dim j As Integer

                    StoreCalcMode = ExcelApp.Calculation
                    ExcelApp.Calculation = Excel.XlCalculation.xlCalculationManual
                    ExcelApp.ScreenUpdating = False
                    ExcelApp.EnableEvents = False
                    ProgressWindow = New frmMCProgress
                    ProgressWindow.Text = "Copying simulation data to worksheet"
                    ProgressWindow.ProgressBar.Value = 0
                    ProgressWindow.lblTimeLeft.Text = ""
                    ProgressWindow.Show()

                    Dim Sheet As Excel.Worksheet
                    Sheet = ExcelApp.Worksheets.Add
                    For j = 0 To Outputs.Count - 1
                        Sheet.Cells(1, j + 1).value = Outputs.Item(j).Name
                        For i = 0 To Outputs.Item(j).RunNV.Length - 1
                            Sheet.Cells(i + 2, j + 1).value = Outputs.Item(j).RunNV(i)
                            If i Mod 1000 = 0 Then
                                ' Uses output 0's length for every output, since all have equal
                                ' length. With 2 outputs of 5000 values, j = 1 and i = 2000 give
                                ' 69.5, which becomes 70.
                                ProgressWindow.ProgressBar.Value = 100 * ((j * Outputs.Item(0).RunNV.Length + i) / (Outputs.Count * Outputs.Item(0).RunNV.Length)) - 0.5
                                System.Windows.Forms.Application.DoEvents()
                                If ProgressWindow.DialogResult = Windows.Forms.DialogResult.Cancel Then
                                    ProgressWindow.Close()
                                    ' Alerts are turned off so deleting the half-filled sheet does
                                    ' not prompt the user.
                                    ExcelApp.DisplayAlerts = False
                                    Sheet.Delete()
                                    ExcelApp.DisplayAlerts = True
                                    ExcelApp.Calculation = StoreCalcMode
                                    ExcelApp.ScreenUpdating = True
                                    ExcelApp.EnableEvents = True
                                    Exit Sub
                                End If
                            End If
                        Next
                    Next
                    ProgressWindow.Close()
                    ExcelApp.Calculation = StoreCalcMode
                    ExcelApp.ScreenUpdating = True
                    ExcelApp.EnableEvents = True
                End If
            End If
        Catch
            MsgBox("Error while copying simulation data to the worksheet.", MsgBoxStyle.Information, My.Application.Info.Title)
            ' On error, ExitSimulationMode restores the Excel settings and also resets the
            ' XLLRandomNumbers flags.
            ExitSimulationMode()
        End Try
    End Sub

    ''' <summary>
    ''' The ExecuteMacrosAfter setting decides whether recorded macros run after or before each
    ''' recalculation.
    ''' </summary>
    Private Sub CalculateAndExecuteMacros()
        Try
            If My.Settings.ExecuteMacrosAfter Then
                ExcelApp.Calculate()
                ExecuteMacros()
            Else
                ExecuteMacros()
                ExcelApp.Calculate()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs each recorded macro by name. A failing macro is ignored so the rest still run.
    ''' </summary>
    Private Sub ExecuteMacros()
        Try
            If XLLRandomNumbers.Macros.Count > 0 Then
                Dim i As Integer
                For i = 0 To XLLRandomNumbers.Macros.Count - 1
                    Try
                        ExcelApp.Application.Run(XLLRandomNumbers.Macros(i).ToString)
                    Catch

                    End Try
                Next
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Resets XLLRandomNumbers to random generation at percentile 0.5 with recording off, and
    ''' clears its cells but not its macros. Then restores Excel's saved settings and closes the
    ''' progress window.
    ''' </summary>
    Private Sub ExitSimulationMode()
        Try
            XLLRandomNumbers.GenerateRandom = True
            XLLRandomNumbers.RecordCells = False
            XLLRandomNumbers.Percentil = 0.5
            XLLRandomNumbers.Cells.Clear()
            ExcelApp.ScreenUpdating = True
            ExcelApp.EnableEvents = True
            ExcelApp.Calculation = StoreCalcMode
            ProgressWindow.Close()
        Catch
            MsgBox("Unknown error while exiting the simulation.", MsgBoxStyle.Information, My.Application.Info.Title)
        End Try
    End Sub

End Class
