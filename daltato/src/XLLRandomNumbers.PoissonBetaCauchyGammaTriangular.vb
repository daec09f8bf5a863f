' Six worksheet functions, for the Poisson, beta, Cauchy, gamma, triangular and discrete
' triangular cases, each pass their arguments unchanged to the matching RandomNumbers routine and
' add one final number chosen by shared mode flags. When GenerateRandom is set, that number is 0.0
' and nothing else happens. Otherwise the calling cell is found through xlCaller and turned into
' an R1C1 address. While RecordCells is set, that cell's address, local name and number format are
' appended to the shared Cells list, and 0.5 is passed. Later, when FlipCell indexes a recorded
' entry with the caller's address, Percentil is passed instead of 0.5. Because all six methods
' repeat this branching, a change to one path usually has to be made in all of them.
#Region " Imports "

Imports System
Imports System.Math
Imports System.Windows.Forms
Imports AddinExpress.MSO
Imports Microsoft.Office.Interop

#End Region

Partial Public Class XLLRandomNumbers
    Inherits AddinExpress.MSO.ADXXLLModule

#Region " Public Methods XLLContainer "

    Partial Friend Class XLLContainer

        ''' <summary>
        ''' Mean is passed through as an Object with no check here. Any exception, whether it comes
        ''' from the caller lookup, from Cells or from RandomNumbers.POISSONRAND, ends in the outer
        ''' Catch as #VALUE!.
        ''' </summary>
        Public Shared Function POISSONRAND(ByVal Mean As Object) As Object
            Try
                ' In GenerateRandom mode the caller is never looked up, so no cell is recorded and
                ' FlipCell and Percentil are ignored.
                If GenerateRandom Then Return RandomNumbers.POISSONRAND(Mean, 0.0)
                Dim r As ADXExcelRef = _Module.CallWorksheetFunction(ADXExcelWorksheetFunction.XlCaller)               '  89 xlCaller
                ' The R1C1 text is the only key that links a recorded entry to a later flip.
                ' Recording and flipping must therefore produce the same string for the same cell.
                Dim address As String = r.ConvertToR1C1Style()
                If RecordCells Then
                    Dim cell As New CellInfoType
                    cell.Address = address
                    Try
                        ' The +1 converts the reference's zero-based row and column into the
                        ' one-based indexes that the interop cells collection expects. Reading
                        ' Name.NameLocal on a cell with no defined name raises an exception, so
                        ' such cells are recorded under their R1C1 address.
                        cell.CellName = refAddin.SheetOf(r).cells(r.RowFirst + 1, r.ColumnFirst + 1).Name.NameLocal
                    Catch
                        cell.CellName = address
                    End Try
                    Try
                        ' If the number format cannot be read, "0.000" is stored in its place, so
                        ' every recorded entry has a format.
                        cell.NumberFormat = refAddin.SheetOf(r).cells(r.RowFirst + 1, r.ColumnFirst + 1).NumberFormat
                    Catch
                        cell.NumberFormat = "0.000"
                    End Try
                    ' There is no duplicate check. Each recalculation of the same cell while
                    ' RecordCells is on appends another entry with the same address, which shifts
                    ' the indexes that FlipCell refers to.
                    Cells.Add(cell)
                    Return RandomNumbers.POISSONRAND(Mean, 0.5)
                ElseIf FlipCell >= 0 And FlipCell < Cells.Count Then
                    ' Every caller with this address gets Percentil, including duplicates recorded
                    ' at other indexes. All other cells keep 0.5.
                    If Cells(FlipCell).Address = address Then
                        Return RandomNumbers.POISSONRAND(Mean, Percentil)
                    Else
                        Return RandomNumbers.POISSONRAND(Mean, 0.5)
                    End If
                Else
                    Return RandomNumbers.POISSONRAND(Mean, 0.5)
                End If
            Catch
                ' Failures are reported to the sheet as #VALUE! instead of being raised to Excel.
                Return ADXExcelError.ADXExcelErrorValue
            End Try
        End Function

        ''' <summary>
        ''' The flow is the same as in POISSONRAND. Alpha and Beta reach RandomNumbers.BETARAND in
        ''' that order, and every branch adds the same 0.0, 0.5 or Percentil as its last argument.
        ''' </summary>
        Public Shared Function BETARAND(ByVal Alpha As Object, Beta As Object) As Object
            Try
                If GenerateRandom Then Return RandomNumbers.BETARAND(Alpha, Beta, 0.0)
                Dim r As ADXExcelRef = _Module.CallWorksheetFunction(ADXExcelWorksheetFunction.XlCaller)               '  89 xlCaller
                Dim address As String = r.ConvertToR1C1Style()
                If RecordCells Then
                    Dim cell As New CellInfoType
                    cell.Address = address
                    Try
                        cell.CellName = refAddin.SheetOf(r).cells(r.RowFirst + 1, r.ColumnFirst + 1).Name.NameLocal
                    Catch
                        cell.CellName = address
                    End Try
                    Try
                        cell.NumberFormat = refAddin.SheetOf(r).cells(r.RowFirst + 1, r.ColumnFirst + 1).NumberFormat
                    Catch
                        cell.NumberFormat = "0.000"
                    End Try
                    Cells.Add(cell)
                    Return RandomNumbers.BETARAND(Alpha, Beta, 0.5)
                ElseIf FlipCell >= 0 And FlipCell < Cells.Count Then
                    If Cells(FlipCell).Address = address Then
                        Return RandomNumbers.BETARAND(Alpha, Beta, Percentil)
                    Else
                        Return RandomNumbers.BETARAND(Alpha, Beta, 0.5)
                    End If
                Else
                    Return RandomNumbers.BETARAND(Alpha, Beta, 0.5)
                End If
            Catch
                Return ADXExcelError.ADXExcelErrorValue
            End Try
        End Function

        ''' <summary>
        ''' The flow is the same as in POISSONRAND. Location and Scale are passed through unchecked,
        ''' so any rule on Scale is left to RandomNumbers.CAUCHYRAND.
        ''' </summary>
        Public Shared Function CAUCHYRAND(ByVal Location As Object, Scale As Object) As Object
            Try
                If GenerateRandom Then Return RandomNumbers.CAUCHYRAND(Location, Scale, 0.0)
                Dim r As ADXExcelRef = _Module.CallWorksheetFunction(ADXExcelWorksheetFunction.XlCaller)               '  89 xlCaller
                Dim address As String = r.ConvertToR1C1Style()
                If RecordCells Then
                    Dim cell As New CellInfoType
                    cell.Address = address
                    Try
                        cell.CellName = refAddin.SheetOf(r).cells(r.RowFirst + 1, r.ColumnFirst + 1).Name.NameLocal
                    Catch
                        cell.CellName = address
                    End Try
                    Try
                        cell.NumberFormat = refAddin.SheetOf(r).cells(r.RowFirst + 1, r.ColumnFirst + 1).NumberFormat
                    Catch
                        cell.NumberFormat = "0.000"
                    End Try
                    Cells.Add(cell)
                    Return RandomNumbers.CAUCHYRAND(Location, Scale, 0.5)
                ElseIf FlipCell >= 0 And FlipCell < Cells.Count Then
                    If Cells(FlipCell).Address = address Then
                        Return RandomNumbers.CAUCHYRAND(Location, Scale, Percentil)
                    Else
                        Return RandomNumbers.CAUCHYRAND(Location, Scale, 0.5)
                    End If
                Else
                    Return RandomNumbers.CAUCHYRAND(Location, Scale, 0.5)
                End If
            Catch
                Return ADXExcelError.ADXExcelErrorValue
            End Try
        End Function

        ''' <summary>
        ''' Scale, Shape and Threshold are passed in that order to RandomNumbers.GAMMARAND. The
        ''' worksheet argument order therefore has to match that routine's parameter order, because
        ''' no names are mapped here.
        ''' </summary>
        Public Shared Function GAMMARAND(ByVal Scale As Object, Shape As Object, Threshold As Object) As Object
            Try
                If GenerateRandom Then Return RandomNumbers.GAMMARAND(Scale, Shape, Threshold, 0.0)
                Dim r As ADXExcelRef = _Module.CallWorksheetFunction(ADXExcelWorksheetFunction.XlCaller)               '  89 xlCaller
                Dim address As String = r.ConvertToR1C1Style()
                If RecordCells Then
                    Dim cell As New CellInfoType
                    cell.Address = address
                    Try
                        cell.CellName = refAddin.SheetOf(r).cells(r.RowFirst + 1, r.ColumnFirst + 1).Name.NameLocal
                    Catch
                        cell.CellName = address
                    End Try
                    Try
                        cell.NumberFormat = refAddin.SheetOf(r).cells(r.RowFirst + 1, r.ColumnFirst + 1).NumberFormat
                    Catch
                        cell.NumberFormat = "0.000"
                    End Try
                    ' Recording works exactly as in the other functions. Cells is one list shared
                    ' by all six functions, so entries from different distributions are mixed
                    ' together, and FlipCell counts across all of them.
                    Cells.Add(cell)
                    Return RandomNumbers.GAMMARAND(Scale, Shape, Threshold, 0.5)
                ElseIf FlipCell >= 0 And FlipCell < Cells.Count Then
                    If Cells(FlipCell).Address = address Then
                        Return RandomNumbers.GAMMARAND(Scale, Shape, Threshold, Percentil)
                    Else
                        Return RandomNumbers.GAMMARAND(Scale, Shape, Threshold, 0.5)
                    End If
                Else
                    Return RandomNumbers.GAMMARAND(Scale, Shape, Threshold, 0.5)
                End If
            Catch
                Return ADXExcelError.ADXExcelErrorValue
            End Try
        End Function

        ''' <summary>
        ''' Min, Mode and Max are passed with no ordering check here. A Mode outside Min..Max gets
        ''' whatever result RandomNumbers.TRIANGULARRAND produces, or #VALUE! if it throws.
        ''' </summary>
        Public Shared Function TRIANGULARRAND(ByVal Min As Object, Mode As Object, Max As Object) As Object
            Try
                If GenerateRandom Then Return RandomNumbers.TRIANGULARRAND(Min, Mode, Max, 0.0)
                Dim r As ADXExcelRef = _Module.CallWorksheetFunction(ADXExcelWorksheetFunction.XlCaller)               '  89 xlCaller
                Dim address As String = r.ConvertToR1C1Style()
                If RecordCells Then
                    Dim cell As New CellInfoType
                    cell.Address = address
                    Try
                        cell.CellName = refAddin.SheetOf(r).cells(r.RowFirst + 1, r.ColumnFirst + 1).Name.NameLocal
                    Catch
                        cell.CellName = address
                    End Try
                    Try
                        cell.NumberFormat = refAddin.SheetOf(r).cells(r.RowFirst + 1, r.ColumnFirst + 1).NumberFormat
                    Catch
                        cell.NumberFormat = "0.000"
                    End Try
                    Cells.Add(cell)
                    Return RandomNumbers.TRIANGULARRAND(Min, Mode, Max, 0.5)
                ElseIf FlipCell >= 0 And FlipCell < Cells.Count Then
                    If Cells(FlipCell).Address = address Then
                        Return RandomNumbers.TRIANGULARRAND(Min, Mode, Max, Percentil)
                    Else
                        Return RandomNumbers.TRIANGULARRAND(Min, Mode, Max, 0.5)
                    End If
                Else
                    Return RandomNumbers.TRIANGULARRAND(Min, Mode, Max, 0.5)
                End If
            Catch
                Return ADXExcelError.ADXExcelErrorValue
            End Try
        End Function

        ''' <summary>
        ''' The arguments and branching match TRIANGULARRAND. Only the routine called differs:
        ''' RandomNumbers.DISCRETETRIANGULARRAND receives the same three values and the same final
        ''' number.
        ''' </summary>
        Public Shared Function DISCRETETRIANGULARRAND(ByVal Min As Object, Mode As Object, Max As Object) As Object
            Try
                If GenerateRandom Then Return RandomNumbers.DISCRETETRIANGULARRAND(Min, Mode, Max, 0.0)
                Dim r As ADXExcelRef = _Module.CallWorksheetFunction(ADXExcelWorksheetFunction.XlCaller)               '  89 xlCaller
                Dim address As String = r.ConvertToR1C1Style()
                If RecordCells Then
                    Dim cell As New CellInfoType
                    cell.Address = address
                    Try
                        cell.CellName = refAddin.SheetOf(r).cells(r.RowFirst + 1, r.ColumnFirst + 1).Name.NameLocal
                    Catch
                        cell.CellName = address
                    End Try
                    Try
                        cell.NumberFormat = refAddin.SheetOf(r).cells(r.RowFirst + 1, r.ColumnFirst + 1).NumberFormat
                    Catch
                        cell.NumberFormat = "0.000"
                    End Try
                    Cells.Add(cell)
                    Return RandomNumbers.DISCRETETRIANGULARRAND(Min, Mode, Max, 0.5)
                ElseIf FlipCell >= 0 And FlipCell < Cells.Count Then
                    If Cells(FlipCell).Address = address Then
                        ' Percentil goes only to the caller that matches the selected entry. It is
                        ' passed as given, with no range check in this method.
                        Return RandomNumbers.DISCRETETRIANGULARRAND(Min, Mode, Max, Percentil)
                    Else
                        Return RandomNumbers.DISCRETETRIANGULARRAND(Min, Mode, Max, 0.5)
                    End If
                Else
                    Return RandomNumbers.DISCRETETRIANGULARRAND(Min, Mode, Max, 0.5)
                End If
            Catch
                ' As in the other five functions, any failure in this body turns into #VALUE!.
                Return ADXExcelError.ADXExcelErrorValue
            End Try
        End Function

    End Class

#End Region

End Class
