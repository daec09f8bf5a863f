' Exposes six worksheet functions, each of which forwards its arguments to the RandomNumbers
' function of the same name and adds one extra last argument chosen from shared state. When
' GenerateRandom is set, that extra argument is 0. Otherwise, the function asks Excel which cell
' is calling it through xlfCaller and converts that cell's address to R1C1 text. With RecordCells
' set, the function appends a CellInfoType for that cell to the shared Cells list and passes 0.5.
' Without it, the function passes Percentil only when the caller's address matches the Cells entry
' at index FlipCell, and 0.5 otherwise. A recording pass therefore has to fill Cells before
' FlipCell can pick out any cell, and any exception turns into Excel's #VALUE! error.
Imports System.Runtime.InteropServices.Marshal
Imports daltato.RandomNumbers
Partial Public Class XLLRandomNumbers
    Inherits AddinExpress.MSO.ADXXLLModule

#Region " XLL Retrun type wrapper class "

    ''' <summary> Hosts UDFs. The class name is used as Category in Excel Insert Function dialog. </summary>
    Partial Friend Class XLLContainer

        ' Devolve un numero aletorio distribuido como una uniforme discreta
        Public Shared Function DISCRETEUNIFORMRAND(ByVal Min, ByVal Max)
            ' The outer Try covers the caller lookup, the recording and the RandomNumbers call
            ' alike, so a failure in any of them, including bad Min or Max values rejected
            ' downstream, reaches the single catch at the end and never propagates into Excel.
            Try
                ' GenerateRandom is checked first and overrides both RecordCells and FlipCell. In
                ' that mode the caller is never queried and nothing is recorded, which keeps this
                ' path free of the xlfCaller round trip.
                If GenerateRandom = True Then
                    Return RandomNumbers.DISCRETEUNIFORMRAND(Min, Max, 0)
                Else
                    ' xlfCaller returns the reference of the cell whose formula invoked this
                    ' function. If the function is evaluated outside a cell formula, this lookup
                    ' or the conversion below throws, and the outer catch returns #VALUE!.
                    Dim callingRange As AddinExpress.MSO.ADXExcelRef = _Module.CallWorksheetFunction(AddinExpress.MSO.ADXExcelWorksheetFunction.xlfCaller)
                    ' The R1C1 text is the key that identifies the cell. It is stored when
                    ' recording and compared, as plain string equality, against
                    ' Cells(FlipCell).Address when not recording.
                    Dim RangeR1C1 As String = callingRange.ConvertToR1C1Style

                    ' Recording mode produces one CellInfoType per evaluation. No check for an
                    ' existing entry with the same address is made, so a cell that recalculates
                    ' twice while RecordCells is set is appended twice, and the indexes that
                    ' FlipCell refers to shift accordingly.
                    If RecordCells = True Then
                        Dim CellInfoInstance As New CellInfoType
                        CellInfoInstance.Address = RangeR1C1
                        Try
                            ' The code treats RowFirst and ColumnFirst as zero-based. Cells index
                            ' from 1, hence the +1 on each.
                            CellInfoInstance.CellName = refAddin.SheetOf(callingRange).cells(callingRange.RowFirst + 1, callingRange.ColumnFirst + 1).Name.NameLocal
                        Catch
                            ' Reading Name.NameLocal throws when the cell has no defined name. In
                            ' that case the R1C1 address doubles as the display name, so CellName
                            ' is never left empty.
                            CellInfoInstance.CellName = RangeR1C1
                        End Try
                        Try
                            ' The number format is read from the same worksheet cell located
                            ' through SheetOf, with the same +1 adjustment on both coordinates as
                            ' the name lookup above.
                            CellInfoInstance.NumberFormat = refAddin.SheetOf(callingRange).cells(callingRange.RowFirst + 1, callingRange.ColumnFirst + 1).NumberFormat
                        Catch
                            ' If the sheet or cell cannot be reached, a three-decimal format is
                            ' stored instead, so every recorded entry carries some format.
                            CellInfoInstance.NumberFormat = "0.000"
                        End Try
                        ' Cells is shared state outside this method. Its order is the order in
                        ' which Excel happened to evaluate the recorded cells, and FlipCell is
                        ' later interpreted as a position in that order.
                        Cells.Add(CellInfoInstance)
                        ' While recording, the value is produced with the fixed argument 0.5, the
                        ' same one that unflipped cells use below.
                        Return RandomNumbers.DISCRETEUNIFORMRAND(Min, Max, 0.5)
                    Else
                        ' Both bounds are tested before indexing. A negative FlipCell, or one at
                        ' or past Cells.Count (for example any value when Cells is empty), falls
                        ' through to the 0.5 branch instead of raising an index error.
                        If FlipCell >= 0 And FlipCell < Cells.Count Then
                            ' Only the single entry at FlipCell is compared. For example, with
                            ' FlipCell = 2, only the cell whose address equals Cells(2).Address
                            ' receives Percentil, and all other cells, recorded or not, receive
                            ' 0.5.
                            If Cells(FlipCell).Address = RangeR1C1 Then
                                ' Percentil is shared state read at evaluation time. Changing it
                                ' only affects the result after the flipped cell recalculates.
                                Return RandomNumbers.DISCRETEUNIFORMRAND(Min, Max, Percentil)
                            Else
                                Return RandomNumbers.DISCRETEUNIFORMRAND(Min, Max, 0.5)
                            End If
                        Else
                            ' Reached when FlipCell is out of range, so every caller gets the 0.5
                            ' argument.
                            Return RandomNumbers.DISCRETEUNIFORMRAND(Min, Max, 0.5)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Any exception is reported to the worksheet as #VALUE! rather than as a .NET
                ' error. This includes a failed caller lookup, a failure to add to Cells and
                ' rejection of the arguments by RandomNumbers.
                Return AddinExpress.MSO.ADXExcelError.xlerrValue
            End Try
        End Function

        ''' <summary>
        ''' Follows the same three-way selection as DISCRETEUNIFORMRAND, with Probability passed
        ''' through untyped. Its validity is left to RandomNumbers, and any rejection surfaces as
        ''' #VALUE!.
        ''' </summary>
        Public Shared Function BERNOUILLIRAND(ByVal Probability)
            Try
                If GenerateRandom = True Then
                    Return RandomNumbers.BERNOUILLIRAND(Probability, 0)
                Else
                    Dim callingRange As AddinExpress.MSO.ADXExcelRef = _Module.CallWorksheetFunction(AddinExpress.MSO.ADXExcelWorksheetFunction.xlfCaller)
                    Dim RangeR1C1 As String = callingRange.ConvertToR1C1Style

                    ' Recording records the same three fields, address, name or address fallback,
                    ' and number format or "0.000", as the other functions, so entries from every
                    ' function share one list and one index space for FlipCell.
                    If RecordCells = True Then
                        Dim CellInfoInstance As New CellInfoType
                        CellInfoInstance.Address = RangeR1C1
                        Try
                            CellInfoInstance.CellName = refAddin.SheetOf(callingRange).cells(callingRange.RowFirst + 1, callingRange.ColumnFirst + 1).Name.NameLocal
                        Catch
                            CellInfoInstance.CellName = RangeR1C1
                        End Try
                        Try
                            CellInfoInstance.NumberFormat = refAddin.SheetOf(callingRange).cells(callingRange.RowFirst + 1, callingRange.ColumnFirst + 1).NumberFormat
                        Catch
                            CellInfoInstance.NumberFormat = "0.000"
                        End Try
                        Cells.Add(CellInfoInstance)
                        Return RandomNumbers.BERNOUILLIRAND(Probability, 0.5)
                    Else
                        If FlipCell >= 0 And FlipCell < Cells.Count Then
                            ' The address match is the only thing that ties a Cells entry to this
                            ' call. An entry recorded by a different function at the same address
                            ' therefore also selects this cell.
                            If Cells(FlipCell).Address = RangeR1C1 Then
                                Return RandomNumbers.BERNOUILLIRAND(Probability, Percentil)
                            Else
                                Return RandomNumbers.BERNOUILLIRAND(Probability, 0.5)
                            End If
                        Else
                            Return RandomNumbers.BERNOUILLIRAND(Probability, 0.5)
                        End If
                    End If
                End If
            Catch ex As Exception
                Return AddinExpress.MSO.ADXExcelError.xlerrValue
            End Try
        End Function

        ''' <summary>
        ''' Trials and Probability are forwarded in that order, with the selected extra argument
        ''' appended last.
        ''' </summary>
        Public Shared Function BINOMIALRAND(ByVal Trials, ByVal Probability)
            Try
                If GenerateRandom = True Then
                    Return RandomNumbers.BINOMIALRAND(Trials, Probability, 0)
                Else
                    Dim callingRange As AddinExpress.MSO.ADXExcelRef = _Module.CallWorksheetFunction(AddinExpress.MSO.ADXExcelWorksheetFunction.xlfCaller)
                    Dim RangeR1C1 As String = callingRange.ConvertToR1C1Style

                    If RecordCells = True Then
                        Dim CellInfoInstance As New CellInfoType
                        CellInfoInstance.Address = RangeR1C1
                        Try
                            CellInfoInstance.CellName = refAddin.SheetOf(callingRange).cells(callingRange.RowFirst + 1, callingRange.ColumnFirst + 1).Name.NameLocal
                        Catch
                            CellInfoInstance.CellName = RangeR1C1
                        End Try
                        Try
                            CellInfoInstance.NumberFormat = refAddin.SheetOf(callingRange).cells(callingRange.RowFirst + 1, callingRange.ColumnFirst + 1).NumberFormat
                        Catch
                            CellInfoInstance.NumberFormat = "0.000"
                        End Try
                        ' Appending happens before the RandomNumbers call, so a cell whose draw
                        ' then throws is still recorded, even though it returns #VALUE!.
                        Cells.Add(CellInfoInstance)
                        Return RandomNumbers.BINOMIALRAND(Trials, Probability, 0.5)
                    Else
                        If FlipCell >= 0 And FlipCell < Cells.Count Then
                            If Cells(FlipCell).Address = RangeR1C1 Then
                                Return RandomNumbers.BINOMIALRAND(Trials, Probability, Percentil)
                            Else
                                Return RandomNumbers.BINOMIALRAND(Trials, Probability, 0.5)
                            End If
                        Else
                            Return RandomNumbers.BINOMIALRAND(Trials, Probability, 0.5)
                        End If
                    End If
                End If
            Catch ex As Exception
                Return AddinExpress.MSO.ADXExcelError.xlerrValue
            End Try
        End Function

        ''' <summary>
        ''' Same branching as the functions above, with only Probability forwarded ahead of the
        ''' extra argument.
        ''' </summary>
        Public Shared Function GEOMETRICRAND(ByVal Probability)
            Try
                If GenerateRandom = True Then
                    Return RandomNumbers.GEOMETRICRAND(Probability, 0)
                Else
                    Dim callingRange As AddinExpress.MSO.ADXExcelRef = _Module.CallWorksheetFunction(AddinExpress.MSO.ADXExcelWorksheetFunction.xlfCaller)
                    Dim RangeR1C1 As String = callingRange.ConvertToR1C1Style

                    If RecordCells = True Then
                        Dim CellInfoInstance As New CellInfoType
                        CellInfoInstance.Address = RangeR1C1
                        Try
                            CellInfoInstance.CellName = refAddin.SheetOf(callingRange).cells(callingRange.RowFirst + 1, callingRange.ColumnFirst + 1).Name.NameLocal
                        Catch
                            CellInfoInstance.CellName = RangeR1C1
                        End Try
                        Try
                            CellInfoInstance.NumberFormat = refAddin.SheetOf(callingRange).cells(callingRange.RowFirst + 1, callingRange.ColumnFirst + 1).NumberFormat
                        Catch
                            CellInfoInstance.NumberFormat = "0.000"
                        End Try
                        Cells.Add(CellInfoInstance)
                        Return RandomNumbers.GEOMETRICRAND(Probability, 0.5)
                    Else
                        If FlipCell >= 0 And FlipCell < Cells.Count Then
                            ' Percentil goes only to the matching cell. The other two 0.5 branches
                            ' are identical to the recording return value.
                            If Cells(FlipCell).Address = RangeR1C1 Then
                                Return RandomNumbers.GEOMETRICRAND(Probability, Percentil)
                            Else
                                Return RandomNumbers.GEOMETRICRAND(Probability, 0.5)
                            End If
                        Else
                            Return RandomNumbers.GEOMETRICRAND(Probability, 0.5)
                        End If
                    End If
                End If
            Catch ex As Exception
                Return AddinExpress.MSO.ADXExcelError.xlerrValue
            End Try
        End Function

        ''' <summary>
        ''' Events and Probability are forwarded in that order. As elsewhere, the extra argument is
        ''' 0 when GenerateRandom is set, Percentil for the flipped cell, and 0.5 otherwise.
        ''' </summary>
        Public Shared Function NEGATIVEBINOMIALRAND(ByVal Events, ByVal Probability)
            Try
                If GenerateRandom = True Then
                    Return RandomNumbers.NEGATIVEBINOMIALRAND(Events, Probability, 0)
                Else
                    Dim callingRange As AddinExpress.MSO.ADXExcelRef = _Module.CallWorksheetFunction(AddinExpress.MSO.ADXExcelWorksheetFunction.xlfCaller)
                    Dim RangeR1C1 As String = callingRange.ConvertToR1C1Style

                    If RecordCells = True Then
                        Dim CellInfoInstance As New CellInfoType
                        CellInfoInstance.Address = RangeR1C1
                        Try
                            CellInfoInstance.CellName = refAddin.SheetOf(callingRange).cells(callingRange.RowFirst + 1, callingRange.ColumnFirst + 1).Name.NameLocal
                        Catch
                            CellInfoInstance.CellName = RangeR1C1
                        End Try
                        Try
                            CellInfoInstance.NumberFormat = refAddin.SheetOf(callingRange).cells(callingRange.RowFirst + 1, callingRange.ColumnFirst + 1).NumberFormat
                        Catch
                            CellInfoInstance.NumberFormat = "0.000"
                        End Try
                        Cells.Add(CellInfoInstance)
                        Return RandomNumbers.NEGATIVEBINOMIALRAND(Events, Probability, 0.5)
                    Else
                        If FlipCell >= 0 And FlipCell < Cells.Count Then
                            If Cells(FlipCell).Address = RangeR1C1 Then
                                Return RandomNumbers.NEGATIVEBINOMIALRAND(Events, Probability, Percentil)
                            Else
                                Return RandomNumbers.NEGATIVEBINOMIALRAND(Events, Probability, 0.5)
                            End If
                        Else
                            Return RandomNumbers.NEGATIVEBINOMIALRAND(Events, Probability, 0.5)
                        End If
                    End If
                End If
            Catch ex As Exception
                Return AddinExpress.MSO.ADXExcelError.xlerrValue
            End Try
        End Function

        ''' <summary>
        ''' Population, TaggedPopulation and Sample are passed through unchecked. Any inconsistency
        ''' among them is left to RandomNumbers, and a thrown exception becomes #VALUE! here.
        ''' </summary>
        Public Shared Function HYPERGEOMETRICRAND(ByVal Population, ByVal TaggedPopulation, ByVal Sample)
            Try
                If GenerateRandom = True Then
                    Return RandomNumbers.HYPERGEOMETRICRAND(Population, TaggedPopulation, Sample, 0)
                Else
                    Dim callingRange As AddinExpress.MSO.ADXExcelRef = _Module.CallWorksheetFunction(AddinExpress.MSO.ADXExcelWorksheetFunction.xlfCaller)
                    Dim RangeR1C1 As String = callingRange.ConvertToR1C1Style

                    If RecordCells = True Then
                        Dim CellInfoInstance As New CellInfoType
                        CellInfoInstance.Address = RangeR1C1
                        Try
                            CellInfoInstance.CellName = refAddin.SheetOf(callingRange).cells(callingRange.RowFirst + 1, callingRange.ColumnFirst + 1).Name.NameLocal
                        Catch
                            CellInfoInstance.CellName = RangeR1C1
                        End Try
                        Try
                            CellInfoInstance.NumberFormat = refAddin.SheetOf(callingRange).cells(callingRange.RowFirst + 1, callingRange.ColumnFirst + 1).NumberFormat
                        Catch
                            CellInfoInstance.NumberFormat = "0.000"
                        End Try
                        Cells.Add(CellInfoInstance)
                        Return RandomNumbers.HYPERGEOMETRICRAND(Population, TaggedPopulation, Sample, 0.5)
                    Else
                        ' The same bounds check as in the other functions guards the Cells lookup.
                        If FlipCell >= 0 And FlipCell < Cells.Count Then
                            If Cells(FlipCell).Address = RangeR1C1 Then
                                Return RandomNumbers.HYPERGEOMETRICRAND(Population, TaggedPopulation, Sample, Percentil)
                            Else
                                Return RandomNumbers.HYPERGEOMETRICRAND(Population, TaggedPopulation, Sample, 0.5)
                            End If
                        Else
                            Return RandomNumbers.HYPERGEOMETRICRAND(Population, TaggedPopulation, Sample, 0.5)
                        End If
                    End If
                End If
            Catch ex As Exception
                ' As in every function in this class, the error value is returned as an
                ' ADXExcelError rather than thrown.
                Return AddinExpress.MSO.ADXExcelError.xlerrValue
            End Try
        End Function


    End Class

#End Region

End Class
