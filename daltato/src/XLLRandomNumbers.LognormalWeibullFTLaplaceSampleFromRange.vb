' Excel worksheet functions for Monte Carlo models that draw from lognormal, Weibull, F, Student t
' and Laplace distributions, or from a block of cell values, by passing the arguments to the
' matching RandomNumbers function together with one extra number. When GenerateRandom is set, that
' number is 0.0. Otherwise the function finds its calling cell. In recording mode it appends the
' cell to the shared Cells list and uses 0.5. Outside recording, only the cell at position
' FlipCell of that list gets Percentil, and every other cell gets 0.5. Any exception becomes
' #VALUE!.
Option Strict Off
Option Explicit On

Imports AddinExpress.MSO

Imports AddinExpress.XL
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports Excel = Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices


Partial Public Class XLLRandomNumbers

    Inherits AddinExpress.MSO.ADXXLLModule

    Partial Friend Class XLLContainer
        'monte carlo random number functions


        Public Shared Function LOGNORMALRAND(ByVal Location As Object, ByVal Scale As Object, ByVal Threshold As Object) As Object

            ' The whole body sits in one Try, so an exception from the caller lookup, the sheet
            ' access or the distribution call turns into the #VALUE! result below instead of
            ' reaching Excel.
            Try

                ' This test comes first, so the caller lookup and the Cells list are not touched
                ' at all in this mode.
                If GenerateRandom Then
                    Return daltato.RandomNumbers.LOGNORMALRAND(Location, Scale, Threshold, 0.0)
                End If

                ' Asking Excel for the Caller gives the reference of the cell whose formula is
                ' being evaluated.
                Dim caller As AddinExpress.MSO.ADXExcelRef = _
                          _Module.CallWorksheetFunction( _
                            AddinExpress.MSO.ADXExcelWorksheetFunction.Caller)

                ' The R1C1 string identifies the cell from here on and is compared by exact string
                ' equality with the addresses stored in Cells.
                Dim thisAddress As String = caller.ConvertToR1C1Style


                ' Each evaluation in recording mode appends a new entry without checking for the
                ' address, so a cell that recalculates twice while recording appears twice in
                ' Cells.
                If RecordCells Then
                    Dim ncell As New XLLRandomNumbers.CellInfoType
                    ncell.Address = thisAddress
                    Try
                        ' The +1 turns the reference's zero-based row and column into the sheet's
                        ' one-based Cells indexing, so a caller in A1 (RowFirst 0, ColumnFirst 0)
                        ' reads cells(1, 1). Reading Name throws when the cell has no defined
                        ' name, and the Catch then uses the address as the label.
                        ncell.CellName = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).Name.NameLocal
                    Catch
                        ncell.CellName = thisAddress
                    End Try
                    Try
                        ncell.NumberFormat = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).NumberFormat
                    Catch
                        ' If the cell's format cannot be read, the entry gets a fixed
                        ' three-decimal format.
                        ncell.NumberFormat = "0.000"
                    End Try
                    Cells.Add(ncell)

                    ' While recording, the cell returns its 0.5 value.
                    Return daltato.RandomNumbers.LOGNORMALRAND(Location, Scale, Threshold, 0.5)
                End If

                ' A FlipCell outside 0 to Cells.Count - 1 skips this block, so with FlipCell = -1
                ' or an empty list every cell falls through to 0.5.
                If FlipCell >= 0 And FlipCell < Cells.Count Then
                    ' Only the cell whose address equals the recorded one at index FlipCell gets
                    ' Percentil. All others stay at 0.5, so one input moves at a time.
                    If Cells(FlipCell).Address = thisAddress Then
                        Return daltato.RandomNumbers.LOGNORMALRAND(Location, Scale, Threshold, Percentil)
                    Else
                        Return daltato.RandomNumbers.LOGNORMALRAND(Location, Scale, Threshold, 0.5)
                    End If
                End If
                Return daltato.RandomNumbers.LOGNORMALRAND(Location, Scale, Threshold, 0.5)

            Catch
                ' The error value shows in the cell as #VALUE!.
                Return AddinExpress.MSO.ADXExcelError.xlErrorValue
            End Try


        End Function


        ''' <summary>
        ''' Range holds the values of the argument block, indexed by row and then column.
        ''' </summary>
        Public Shared Function SAMPLEFROMRANGE(ByVal Range(,) As Object) As Object
            Try
                ' Only blocks of 1 to 1000 values are accepted. A 40 by 25 block (1000) passes,
                ' and a 40 by 26 block (1040) returns #VALUE! through the Else branch.
                If Range.Length > 0 And Range.Length <= 1000 Then

                    ' The size is rows times columns, and it is taken from the upper bounds. For
                    ' example, a 3 by 2 block gives indexes 0 to 5.
                    Dim dataset(((Range.GetUpperBound(0) + 1) * (Range.GetUpperBound(1) + 1)) - 1) As Double
                    Dim i As Integer
                    Dim j As Integer
                    For i = 0 To Range.GetUpperBound(0)

                        For j = 0 To Range.GetUpperBound(1)
                            ' Elements go into the array row by row. In the 3 by 2 example,
                            ' Range(2, 1) lands at 2 * 2 + 1 = 5, the last slot. With Option
                            ' Strict Off each value is converted to Double at run time, and one
                            ' that cannot be converted throws, so the whole call returns #VALUE!.
                            dataset(i * (Range.GetUpperBound(1) + 1) + j) = Range(i, j)
                        Next

                    Next

                    ' The array is built before the mode check, so a block that cannot be
                    ' converted fails in every mode.
                    If GenerateRandom Then
                        Return daltato.RandomNumbers.SAMPLEFROMRANGE(dataset, 0.0)
                    End If

                    Dim caller As AddinExpress.MSO.ADXExcelRef = _
                       _Module.CallWorksheetFunction( _
                         AddinExpress.MSO.ADXExcelWorksheetFunction.Caller)

                    Dim thisAddress As String = caller.ConvertToR1C1Style


                    ' Recording here works the same way as in LOGNORMALRAND: one entry per
                    ' evaluation, with the name or the address as the label and a fallback format.
                    If RecordCells Then

                        Dim ncell As New XLLRandomNumbers.CellInfoType
                        ncell.Address = thisAddress
                        Try
                            ncell.CellName = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).Name.NameLocal
                        Catch
                            ncell.CellName = thisAddress
                        End Try
                        Try
                            ncell.NumberFormat = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).NumberFormat
                        Catch
                            ncell.NumberFormat = "0.000"
                        End Try
                        Cells.Add(ncell)

                        Return daltato.RandomNumbers.SAMPLEFROMRANGE(dataset, 0.5)
                    End If


                    ' In the flip phase the whole array goes to RandomNumbers.SAMPLEFROMRANGE each
                    ' time. Only the selected cell gets Percentil.
                    If FlipCell >= 0 And FlipCell < Cells.Count Then
                        If Cells(FlipCell).Address = thisAddress Then
                            Return daltato.RandomNumbers.SAMPLEFROMRANGE(dataset, Percentil)
                        Else
                            Return daltato.RandomNumbers.SAMPLEFROMRANGE(dataset, 0.5)
                        End If
                    End If

                    Return daltato.RandomNumbers.SAMPLEFROMRANGE(dataset, 0.5)

                Else
                    ' This branch covers both an empty block and one larger than 1000 values.
                    Return AddinExpress.MSO.ADXExcelError.xlErrorValue
                End If


            Catch
                Return AddinExpress.MSO.ADXExcelError.xlErrorValue
            End Try

        End Function

        ''' <summary>
        ''' Same flow as LOGNORMALRAND, with the arguments Shape, Scale and Threshold passed to
        ''' RandomNumbers.WEIBULLRAND unchanged.
        ''' </summary>
        Public Shared Function WEIBULLRAND(ByVal Shape As Object, ByVal Scale As Object, ByVal Threshold As Object) As Object

            Try

                If GenerateRandom Then
                    Return RandomNumbers.WEIBULLRAND(Shape, Scale, Threshold, 0.0)
                End If

                Dim caller As AddinExpress.MSO.ADXExcelRef = _
                          _Module.CallWorksheetFunction( _
                            AddinExpress.MSO.ADXExcelWorksheetFunction.Caller)

                Dim thisAddress As String = caller.ConvertToR1C1Style


                ' Recording adds this cell to the same shared Cells list used by every function
                ' here, so FlipCell indexes across all of them in the order the cells were
                ' evaluated.
                If RecordCells Then
                    Dim ncell As New XLLRandomNumbers.CellInfoType
                    ncell.Address = thisAddress
                    Try
                        ncell.CellName = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).Name.NameLocal
                    Catch
                        ncell.CellName = thisAddress
                    End Try
                    Try
                        ncell.NumberFormat = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).NumberFormat
                    Catch
                        ncell.NumberFormat = "0.000"
                    End Try
                    Cells.Add(ncell)

                    Return RandomNumbers.WEIBULLRAND(Shape, Scale, Threshold, 0.5)
                End If

                ' FlipCell and Percentil are shared, so at most one cell in the list gets a value
                ' other than 0.5 on each pass.
                If FlipCell >= 0 And FlipCell < Cells.Count Then
                    If Cells(FlipCell).Address = thisAddress Then
                        Return RandomNumbers.WEIBULLRAND(Shape, Scale, Threshold, Percentil)
                    Else
                        Return RandomNumbers.WEIBULLRAND(Shape, Scale, Threshold, 0.5)
                    End If
                End If
                Return RandomNumbers.WEIBULLRAND(Shape, Scale, Threshold, 0.5)
            Catch
                Return AddinExpress.MSO.ADXExcelError.xlErrorValue
            End Try
        End Function
        ''' <summary>
        ''' Same flow, with the two degrees-of-freedom arguments passed to RandomNumbers.FRAND
        ''' unchanged. Any check of their values is left to that call, and a failure there becomes
        ''' #VALUE!.
        ''' </summary>
        Public Shared Function FRAND(ByVal NumDF As Object, ByVal DenDF As Object) As Object

            Try

                If GenerateRandom Then
                    Return RandomNumbers.FRAND(NumDF, DenDF, 0.0)
                End If

                Dim caller As AddinExpress.MSO.ADXExcelRef = _
                          _Module.CallWorksheetFunction( _
                            AddinExpress.MSO.ADXExcelWorksheetFunction.Caller)

                Dim thisAddress As String = caller.ConvertToR1C1Style


                If RecordCells Then
                    Dim ncell As New XLLRandomNumbers.CellInfoType
                    ncell.Address = thisAddress
                    Try
                        ncell.CellName = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).Name.NameLocal
                    Catch
                        ncell.CellName = thisAddress
                    End Try
                    Try
                        ncell.NumberFormat = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).NumberFormat
                    Catch
                        ncell.NumberFormat = "0.000"
                    End Try
                    Cells.Add(ncell)

                    Return RandomNumbers.FRAND(NumDF, DenDF, 0.5)
                End If

                ' The address match is the only link between this cell and the FlipCell entry, so
                ' moving the formula to another cell after recording breaks the match, and the
                ' cell then gets 0.5.
                If FlipCell >= 0 And FlipCell < Cells.Count Then
                    If Cells(FlipCell).Address = thisAddress Then
                        Return RandomNumbers.FRAND(NumDF, DenDF, Percentil)
                    Else
                        Return RandomNumbers.FRAND(NumDF, DenDF, 0.5)
                    End If
                End If
                Return RandomNumbers.FRAND(NumDF, DenDF, 0.5)
            Catch
                Return AddinExpress.MSO.ADXExcelError.xlErrorValue
            End Try
        End Function

        ''' <summary>
        ''' Same flow, with the single degrees-of-freedom argument passed to
        ''' RandomNumbers.STUDENTTRAND.
        ''' </summary>
        Public Shared Function STUDENTTRAND(ByVal [DF] As Object) As Object

            Try

                If GenerateRandom Then
                    Return RandomNumbers.STUDENTTRAND([DF], 0.0)
                End If

                Dim caller As AddinExpress.MSO.ADXExcelRef = _
                          _Module.CallWorksheetFunction( _
                            AddinExpress.MSO.ADXExcelWorksheetFunction.Caller)

                Dim thisAddress As String = caller.ConvertToR1C1Style


                ' Entries are appended in the order Excel evaluates the formulas, and that order
                ' sets which index FlipCell picks out.
                If RecordCells Then
                    Dim ncell As New XLLRandomNumbers.CellInfoType
                    ncell.Address = thisAddress
                    Try
                        ncell.CellName = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).Name.NameLocal
                    Catch
                        ncell.CellName = thisAddress
                    End Try
                    Try
                        ncell.NumberFormat = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).NumberFormat
                    Catch
                        ncell.NumberFormat = "0.000"
                    End Try
                    Cells.Add(ncell)

                    Return RandomNumbers.STUDENTTRAND([DF], 0.5)
                End If

                If FlipCell >= 0 And FlipCell < Cells.Count Then
                    If Cells(FlipCell).Address = thisAddress Then
                        Return RandomNumbers.STUDENTTRAND([DF], Percentil)
                    Else
                        Return RandomNumbers.STUDENTTRAND([DF], 0.5)
                    End If
                End If
                Return RandomNumbers.STUDENTTRAND([DF], 0.5)
            Catch
                Return AddinExpress.MSO.ADXExcelError.xlErrorValue
            End Try

        End Function

      
        ''' <summary>
        ''' Same flow, with Location and Scale passed to RandomNumbers.LAPLACERAND.
        ''' </summary>
        Public Shared Function LAPLACERAND(ByVal Location As Object, ByVal Scale As Object) As Object

            Try

                If GenerateRandom Then
                    Return RandomNumbers.LAPLACERAND(Location, Scale, 0.0)
                End If

                Dim caller As AddinExpress.MSO.ADXExcelRef = _
                          _Module.CallWorksheetFunction( _
                            AddinExpress.MSO.ADXExcelWorksheetFunction.Caller)

                Dim thisAddress As String = caller.ConvertToR1C1Style


                ' The label and format fallbacks match the other functions, so every entry in
                ' Cells has an address, a label and a format.
                If RecordCells Then
                    Dim ncell As New XLLRandomNumbers.CellInfoType
                    ncell.Address = thisAddress
                    Try
                        ncell.CellName = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).Name.NameLocal
                    Catch
                        ncell.CellName = thisAddress
                    End Try
                    Try
                        ncell.NumberFormat = refAddin.SheetOf(caller).cells(caller.RowFirst + 1, caller.ColumnFirst + 1).NumberFormat
                    Catch
                        ncell.NumberFormat = "0.000"
                    End Try
                    Cells.Add(ncell)

                    Return RandomNumbers.LAPLACERAND(Location, Scale, 0.5)
                End If

                ' The range check uses the current Cells.Count, so a FlipCell set beyond the
                ' recorded entries falls through to the 0.5 return.
                If FlipCell >= 0 And FlipCell < Cells.Count Then
                    If Cells(FlipCell).Address = thisAddress Then
                        Return RandomNumbers.LAPLACERAND(Location, Scale, Percentil)
                    Else
                        Return RandomNumbers.LAPLACERAND(Location, Scale, 0.5)
                    End If
                End If
                Return RandomNumbers.LAPLACERAND(Location, Scale, 0.5)

            Catch
                ' As in the other functions, any failure in the body, including the caller lookup,
                ' ends here as #VALUE!.
                Return AddinExpress.MSO.ADXExcelError.xlErrorValue
            End Try


        End Function
    End Class
End Class
