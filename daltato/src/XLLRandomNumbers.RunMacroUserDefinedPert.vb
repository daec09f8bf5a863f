' Excel worksheet functions for an add-in: RUNMACRO runs a named macro, and USERDEFINEDRAND and
' PERTRAND return values drawn through RandomNumbers. Shared state picks what each call does. When
' GenerateRandom is set, the sampling functions pass 0 as the last argument and never touch Cells.
' When RecordCells is set, macro names go into Macros and each calling cell's address, name and
' number format go into Cells, with the sample taken at 0.5. Otherwise only the cell whose R1C1
' address matches Cells(FlipCell) is evaluated at Percentil, and all others at 0.5, so Cells must
' be recorded before a flip pass can match anything.
Imports AddinExpress.MSO

Partial Public Class XLLRandomNumbers
    Inherits AddinExpress.MSO.ADXXLLModule


    Friend Partial Class XLLContainer

#Region "Public functions and subs"

        Public Shared Function RUNMACRO(ByVal Name As Object) As Object
            Try
                If Not IsNothing(Name) Then
                    ' While recording, the name is only collected and labelled, not run.
                    If RecordCells Then
                        Macros.Add(Name.ToString)
                        Return "Run: " & Name.ToString
                    Else
                        If Not IsNothing(Name) AndAlso Name.ToString <> "" Then
                            ' Calculation mode and event state are saved so both the success path
                            ' and the Catch can restore them.
                            Dim originalMode As Excel.XlCalculation = refAddin.ExcelApp.Calculation
                            Dim originalEvents As Boolean = refAddin.ExcelApp.EnableEvents
                            Try
                                ' With manual calculation and events off, changes the macro makes
                                ' do not trigger recalculation or event handlers while it runs.
                                refAddin.ExcelApp.Calculation = Excel.XlCalculation.xlCalculationManual
                                refAddin.ExcelApp.EnableEvents = False
                                refAddin.ExcelApp.Application.Run(Name.ToString)
                                refAddin.ExcelApp.Calculation = originalMode
                                refAddin.ExcelApp.EnableEvents = originalEvents
                            Catch
                                refAddin.ExcelApp.Calculation = originalMode
                                refAddin.ExcelApp.EnableEvents = originalEvents
                                ' A failing macro shows as #VALUE! in the cell once the saved
                                ' state is back.
                                Return ADXExcelError.ADXExcelErrorValue
                            End Try
                        End If
                        ' An empty name skips the run but still returns the label.
                        Return "Run: " & Name.ToString
                    End If
                Else
                    ' A missing argument gives #VALUE!.
                    Return ADXExcelError.ADXExcelErrorValue
                End If
            Catch
                Return ADXExcelError.ADXExcelErrorValue
            End Try
        End Function

        Public Shared Function USERDEFINEDRAND(ByVal Range(,) As Object) As Object
            Try
                ' Length counts every element, so a 3-row, 2-column range has Length 6 and passes,
                ' one row of two columns (Length 2) fails, and 2000 elements allows at most 1000
                ' two-column rows.
                If (Range.Length > 2 And Range.Rank = 2) And (Range.Length <= 2000) Then
                    ' One slot per row: R takes the first column and P the second, and any
                    ' non-numeric entry in either column returns #VALUE!.
                    Dim R(Range.GetUpperBound(0)) As Double
                    Dim P(Range.GetUpperBound(0)) As Double
                    For I = 0 To Range.GetUpperBound(0)
                        If IsNumeric(Range(I, 0)) Then
                            R(I) = CDbl(Range(I, 0))
                        Else
                            Return ADXExcelError.ADXExcelErrorValue
                        End If
                    Next
                    For I = 0 To Range.GetUpperBound(0)
                        If IsNumeric(Range(I, 1)) Then
                            P(I) = CDbl(Range(I, 1))
                        Else
                            Return ADXExcelError.ADXExcelErrorValue
                        End If
                    Next
                    If GenerateRandom Then
                        ' The result of RandomNumbers.USERDEFINEDRAND is used as an index into R,
                        ' so the value returned is taken from the first column.
                        Return R(RandomNumbers.USERDEFINEDRAND(P, 0))
                    Else
                        ' The calling cell's R1C1 address is the key used to match this call
                        ' against the recorded Cells list.
                        Dim caller As ADXExcelRef = CType(_Module.CallWorksheetFunction(ADXExcelWorksheetFunction.Caller), ADXExcelRef)
                        Dim RAddress = caller.ConvertToR1C1Style
                        If RecordCells Then
                            Dim cellInfo = New CellInfoType
                            cellInfo.Address = RAddress
                            Try
                                ' One is added to the zero-based row and column of the reference
                                ' to get the one-based indexes Cells takes; a cell with no defined
                                ' name falls back to its address.
                                cellInfo.CellName = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).Name.NameLocal
                            Catch
                                cellInfo.CellName = RAddress
                            End Try
                            Try
                                cellInfo.NumberFormat = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).NumberFormat
                            Catch
                                ' If the format can't be read, "0.000" is stored instead.
                                cellInfo.NumberFormat = "0.000"
                            End Try
                            Cells.Add(cellInfo)
                            Return R(RandomNumbers.USERDEFINEDRAND(P, 0.5))
                        ElseIf FlipCell >= 0 And FlipCell < Cells.Count Then
                            If CType(Cells(FlipCell), CellInfoType).Address = RAddress Then
                                ' Only the cell selected by FlipCell moves to Percentil; every
                                ' other cell stays at 0.5.
                                Return R(RandomNumbers.USERDEFINEDRAND(P, Percentil))
                            Else
                                Return R(RandomNumbers.USERDEFINEDRAND(P, 0.5))
                            End If
                        Else
                            Return R(RandomNumbers.USERDEFINEDRAND(P, 0.5))
                        End If
                    End If
                Else
                    Return ADXExcelError.ADXExcelErrorValue
                End If
            Catch
                Return ADXExcelError.ADXExcelErrorValue
            End Try
        End Function

        ''' <summary>
        ''' Min, Mode and Max go to RandomNumbers.PERTRAND unchanged, and any exception raised there
        ''' becomes #VALUE!. The mode handling matches USERDEFINEDRAND.
        ''' </summary>
        Public Shared Function PERTRAND(ByVal Min As Object, ByVal Mode As Object, ByVal Max As Object) As Object
            Try
                If GenerateRandom Then
                    Return RandomNumbers.PERTRAND(Min, Mode, Max, 0)
                Else
                    Dim caller As ADXExcelRef = CType(_Module.CallWorksheetFunction(ADXExcelWorksheetFunction.Caller), ADXExcelRef)
                    Dim RAddress = caller.ConvertToR1C1Style
                    If RecordCells Then
                        Dim cellInfo = New CellInfoType
                        cellInfo.Address = RAddress
                        Try
                            ' Recording stores the same address, name and number-format fallbacks
                            ' as USERDEFINEDRAND.
                            cellInfo.CellName = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).Name.NameLocal
                        Catch
                            cellInfo.CellName = RAddress
                        End Try
                        Try
                            cellInfo.NumberFormat = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).NumberFormat
                        Catch
                            cellInfo.NumberFormat = "0.000"
                        End Try
                        Cells.Add(cellInfo)
                        Return RandomNumbers.PERTRAND(Min, Mode, Max, 0.5)
                    ElseIf FlipCell >= 0 And FlipCell < Cells.Count Then
                        If CType(Cells(FlipCell), CellInfoType).Address = RAddress Then
                            ' The matching cell is evaluated at Percentil and all others at 0.5.
                            Return RandomNumbers.PERTRAND(Min, Mode, Max, Percentil)
                        Else
                            Return RandomNumbers.PERTRAND(Min, Mode, Max, 0.5)
                        End If
                    Else
                        Return RandomNumbers.PERTRAND(Min, Mode, Max, 0.5)
                    End If
                End If
            Catch
                Return ADXExcelError.ADXExcelErrorValue
            End Try
        End Function

#End Region
    End Class

End Class
