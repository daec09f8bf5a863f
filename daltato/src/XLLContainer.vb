' Exposes six distribution functions as Excel worksheet functions. Each one wraps the matching
' RandomNumbers call in the same three-way switch. When GenerateRandom is set, the value is drawn
' with a last argument of 0. Otherwise the calling cell is found through Excel's Caller and
' written as an R1C1 address. While RecordCells is True, each call appends a CellInfoType for that
' cell to the shared Cells list; afterwards each call compares its address with Cells(FlipCell),
' so only the matching cell gets Percentil and every other cell gets 0.5. Any exception becomes
' #VALUE!.
Imports MonteCarlo

Partial Public Class XLLRandomNumbers
    Inherits AddinExpress.MSO.ADXXLLModule

    Partial Friend Class XLLContainer

#Region "Distributions"


        ''' <summary>
        ''' Order and Scale arrive from the worksheet as Object and are passed on without
        ''' conversion, so any checking is left to RandomNumbers.ERLANGRAND. An exception thrown
        ''' there reaches the outer Catch.
        ''' </summary>
        Public Shared Function ERLANGRAND(ByVal Order As Object, ByVal Scale As Object) As Object
            Try
                ' GenerateRandom is tested before anything else, so in that mode no caller lookup
                ' or recording happens and Cells is left untouched.
                If GenerateRandom Then
                    Return RandomNumbers.ERLANGRAND(Order, Scale, 0)
                Else
                    ' Caller returns a reference to the worksheet cell whose formula is being
                    ' evaluated, which ties this call to that one cell.
                    Dim refParam As AddinExpress.MSO.ADXExcelRef = _Module.CallWorksheetFunction(AddinExpress.MSO.ADXExcelWorksheetFunction.Caller)

                    ' The R1C1 text is the key both for recording and for matching against
                    ' Cells(FlipCell), so the two paths must build it the same way.
                    Dim address As String = refParam.ConvertToR1C1Style

                    If RecordCells = True Then

                        Dim tmpCell As New CellInfoType
                        tmpCell.Address = address
                        Try
                            ' ADXExcelRef rows and columns count from 0, while the sheet's cells
                            ' collection counts from 1, hence the +1. For RowFirst 0 and
                            ' ColumnFirst 0 this reads cell (1,1), the top-left cell.
                            tmpCell.CellName = refAddin.SheetOf(refParam).cells(refParam.RowFirst + 1, refParam.ColumnFirst + 1).Name.NameLocal
                        Catch
                            ' If the name lookup fails for any reason, the address serves as the
                            ' display name, so the record always has one.
                            tmpCell.CellName = address
                        End Try
                        Try
                            tmpCell.NumberFormat = refAddin.SheetOf(refParam).cells(refParam.RowFirst + 1, refParam.ColumnFirst + 1).NumberFormat
                        Catch
                            ' This is the fallback format, used when the cell's own format can't
                            ' be read.
                            tmpCell.NumberFormat = "0.000"
                        End Try

                        ' The entry is appended without checking for an existing one, and its
                        ' position in Cells is the index FlipCell later refers to.
                        Cells.Add(tmpCell)

                        ' While recording, the value is computed with 0.5 rather than Percentil,
                        ' whatever FlipCell holds.
                        Return RandomNumbers.ERLANGRAND(Order, Scale, 0.5)
                    ElseIf FlipCell >= 0 And Not FlipCell >= Cells.Count Then
                        ' This is reached only when 0 <= FlipCell < Cells.Count, which keeps the
                        ' index valid. With three recorded cells, FlipCell 2 is checked here,
                        ' while FlipCell 3 or -1 falls to the final Else.
                        If Cells(FlipCell).Address = address Then
                            ' Only the cell whose address equals the selected entry's address
                            ' receives Percentil.
                            Return RandomNumbers.ERLANGRAND(Order, Scale, Percentil)
                        Else
                            Return RandomNumbers.ERLANGRAND(Order, Scale, 0.5)
                        End If
                    Else
                        Return RandomNumbers.ERLANGRAND(Order, Scale, 0.5)
                    End If

                End If
            Catch
                Return AddinExpress.MSO.ADXExcelError.xlErrorValue
            End Try
        End Function

        ''' <summary>
        ''' Same flow as ERLANGRAND with three inputs: Shape, Scale and Location are forwarded in
        ''' that order, ahead of the last argument chosen below.
        ''' </summary>
        Public Shared Function GENERALIZEDPARETORAND(ByVal Shape As Object, ByVal Scale As Object, ByVal Location As Object) As Object
            Try
                If GenerateRandom Then
                    Return RandomNumbers.GENERALIZEDPARETORAND(Shape, Scale, Location, 0)
                Else
                    Dim refParam As AddinExpress.MSO.ADXExcelRef = _Module.CallWorksheetFunction(AddinExpress.MSO.ADXExcelWorksheetFunction.Caller)

                    Dim address As String = refParam.ConvertToR1C1Style

                    If RecordCells = True Then

                        Dim tmpCell As New CellInfoType
                        tmpCell.Address = address
                        Try
                            tmpCell.CellName = refAddin.SheetOf(refParam).cells(refParam.RowFirst + 1, refParam.ColumnFirst + 1).Name.NameLocal
                        Catch
                            tmpCell.CellName = address
                        End Try
                        Try
                            tmpCell.NumberFormat = refAddin.SheetOf(refParam).cells(refParam.RowFirst + 1, refParam.ColumnFirst + 1).NumberFormat
                        Catch
                            tmpCell.NumberFormat = "0.000"
                        End Try

                        ' All six functions add to the same Cells list, so the order in which
                        ' cells of any distribution are recorded decides each entry's index.
                        Cells.Add(tmpCell)

                        Return RandomNumbers.GENERALIZEDPARETORAND(Shape, Scale, Location, 0.5)
                    ElseIf FlipCell >= 0 And Not FlipCell >= Cells.Count Then
                        If Cells(FlipCell).Address = address Then
                            Return RandomNumbers.GENERALIZEDPARETORAND(Shape, Scale, Location, Percentil)
                        Else
                            Return RandomNumbers.GENERALIZEDPARETORAND(Shape, Scale, Location, 0.5)
                        End If
                    Else
                        ' An out-of-range FlipCell and a non-matching address give the same 0.5
                        ' result.
                        Return RandomNumbers.GENERALIZEDPARETORAND(Shape, Scale, Location, 0.5)
                    End If

                End If
            Catch
                Return AddinExpress.MSO.ADXExcelError.xlErrorValue
            End Try
        End Function

        ''' <summary>
        ''' Same flow with two inputs, Scale then Location, passed unchanged to
        ''' RandomNumbers.GUMBELRAND.
        ''' </summary>
        Public Shared Function GUMBELRAND(ByVal Scale As Object, ByVal Location As Object) As Object
            Try
                If GenerateRandom Then
                    Return RandomNumbers.GUMBELRAND(Scale, Location, 0)
                Else
                    ' The Caller lookup sits inside the Try, so a failure to obtain the calling
                    ' cell also yields #VALUE! instead of an unhandled error.
                    Dim refParam As AddinExpress.MSO.ADXExcelRef = _Module.CallWorksheetFunction(AddinExpress.MSO.ADXExcelWorksheetFunction.Caller)

                    Dim address As String = refParam.ConvertToR1C1Style

                    If RecordCells = True Then

                        Dim tmpCell As New CellInfoType
                        tmpCell.Address = address
                        Try
                            tmpCell.CellName = refAddin.SheetOf(refParam).cells(refParam.RowFirst + 1, refParam.ColumnFirst + 1).Name.NameLocal
                        Catch
                            tmpCell.CellName = address
                        End Try
                        Try
                            tmpCell.NumberFormat = refAddin.SheetOf(refParam).cells(refParam.RowFirst + 1, refParam.ColumnFirst + 1).NumberFormat
                        Catch
                            tmpCell.NumberFormat = "0.000"
                        End Try

                        Cells.Add(tmpCell)

                        Return RandomNumbers.GUMBELRAND(Scale, Location, 0.5)
                    ElseIf FlipCell >= 0 And Not FlipCell >= Cells.Count Then
                        If Cells(FlipCell).Address = address Then
                            Return RandomNumbers.GUMBELRAND(Scale, Location, Percentil)
                        Else
                            Return RandomNumbers.GUMBELRAND(Scale, Location, 0.5)
                        End If
                    Else
                        Return RandomNumbers.GUMBELRAND(Scale, Location, 0.5)
                    End If

                End If
            Catch
                ' Any exception in any branch ends here and shows #VALUE! in the cell. If it is
                ' thrown by the RandomNumbers call after Cells.Add, the new entry stays recorded.
                Return AddinExpress.MSO.ADXExcelError.xlErrorValue
            End Try
        End Function

        ''' <summary>
        ''' Same flow with Scale and Location forwarded in that order to
        ''' RandomNumbers.INVERSEGAUSSIANRAND.
        ''' </summary>
        Public Shared Function INVERSEGAUSSIANRAND(ByVal Scale As Object, ByVal Location As Object) As Object
            Try
                If GenerateRandom Then
                    Return RandomNumbers.INVERSEGAUSSIANRAND(Scale, Location, 0)
                Else
                    Dim refParam As AddinExpress.MSO.ADXExcelRef = _Module.CallWorksheetFunction(AddinExpress.MSO.ADXExcelWorksheetFunction.Caller)

                    Dim address As String = refParam.ConvertToR1C1Style

                    If RecordCells = True Then

                        Dim tmpCell As New CellInfoType
                        tmpCell.Address = address
                        Try
                            tmpCell.CellName = refAddin.SheetOf(refParam).cells(refParam.RowFirst + 1, refParam.ColumnFirst + 1).Name.NameLocal
                        Catch
                            tmpCell.CellName = address
                        End Try
                        Try
                            tmpCell.NumberFormat = refAddin.SheetOf(refParam).cells(refParam.RowFirst + 1, refParam.ColumnFirst + 1).NumberFormat
                        Catch
                            tmpCell.NumberFormat = "0.000"
                        End Try

                        ' The name and format lookups above each have their own Try, so a failed
                        ' lookup never stops the entry from being added here.
                        Cells.Add(tmpCell)

                        Return RandomNumbers.INVERSEGAUSSIANRAND(Scale, Location, 0.5)
                    ElseIf FlipCell >= 0 And Not FlipCell >= Cells.Count Then
                        If Cells(FlipCell).Address = address Then
                            Return RandomNumbers.INVERSEGAUSSIANRAND(Scale, Location, Percentil)
                        Else
                            Return RandomNumbers.INVERSEGAUSSIANRAND(Scale, Location, 0.5)
                        End If
                    Else
                        Return RandomNumbers.INVERSEGAUSSIANRAND(Scale, Location, 0.5)
                    End If

                End If
            Catch
                Return AddinExpress.MSO.ADXExcelError.xlErrorValue
            End Try
        End Function

        ''' <summary>
        ''' Single-input variant of the same flow: only Scale is forwarded, followed by the chosen
        ''' last argument.
        ''' </summary>
        Public Shared Function MAXWELLRAND(ByVal Scale As Object) As Object
            Try
                If GenerateRandom Then
                    Return RandomNumbers.MAXWELLRAND(Scale, 0)
                Else
                    Dim refParam As AddinExpress.MSO.ADXExcelRef = _Module.CallWorksheetFunction(AddinExpress.MSO.ADXExcelWorksheetFunction.Caller)

                    Dim address As String = refParam.ConvertToR1C1Style

                    If RecordCells = True Then

                        Dim tmpCell As New CellInfoType
                        tmpCell.Address = address
                        Try
                            tmpCell.CellName = refAddin.SheetOf(refParam).cells(refParam.RowFirst + 1, refParam.ColumnFirst + 1).Name.NameLocal
                        Catch
                            tmpCell.CellName = address
                        End Try
                        Try
                            tmpCell.NumberFormat = refAddin.SheetOf(refParam).cells(refParam.RowFirst + 1, refParam.ColumnFirst + 1).NumberFormat
                        Catch
                            tmpCell.NumberFormat = "0.000"
                        End Try

                        Cells.Add(tmpCell)

                        Return RandomNumbers.MAXWELLRAND(Scale, 0.5)
                    ElseIf FlipCell >= 0 And Not FlipCell >= Cells.Count Then
                        If Cells(FlipCell).Address = address Then
                            Return RandomNumbers.MAXWELLRAND(Scale, Percentil)
                        Else
                            Return RandomNumbers.MAXWELLRAND(Scale, 0.5)
                        End If
                    Else
                        Return RandomNumbers.MAXWELLRAND(Scale, 0.5)
                    End If

                End If
            Catch
                Return AddinExpress.MSO.ADXExcelError.xlErrorValue
            End Try
        End Function

        ''' <summary>
        ''' Single-input variant like MAXWELLRAND, forwarding Scale to RandomNumbers.RALEIGHRAND.
        ''' </summary>
        Public Shared Function RALEIGHRAND(ByVal Scale As Object) As Object
            Try
                If GenerateRandom Then
                    Return RandomNumbers.RALEIGHRAND(Scale, 0)
                Else
                    Dim refParam As AddinExpress.MSO.ADXExcelRef = _Module.CallWorksheetFunction(AddinExpress.MSO.ADXExcelWorksheetFunction.Caller)

                    Dim address As String = refParam.ConvertToR1C1Style

                    If RecordCells = True Then

                        Dim tmpCell As New CellInfoType
                        tmpCell.Address = address
                        Try
                            tmpCell.CellName = refAddin.SheetOf(refParam).cells(refParam.RowFirst + 1, refParam.ColumnFirst + 1).Name.NameLocal
                        Catch
                            tmpCell.CellName = address
                        End Try
                        Try
                            tmpCell.NumberFormat = refAddin.SheetOf(refParam).cells(refParam.RowFirst + 1, refParam.ColumnFirst + 1).NumberFormat
                        Catch
                            tmpCell.NumberFormat = "0.000"
                        End Try

                        Cells.Add(tmpCell)

                        Return RandomNumbers.RALEIGHRAND(Scale, 0.5)
                    ElseIf FlipCell >= 0 And Not FlipCell >= Cells.Count Then
                        ' A cell matches only if its current R1C1 address equals the recorded one.
                        ' An address that has changed since recording, for instance after rows are
                        ' inserted above it, no longer matches and the cell gets 0.5.
                        If Cells(FlipCell).Address = address Then
                            Return RandomNumbers.RALEIGHRAND(Scale, Percentil)
                        Else
                            Return RandomNumbers.RALEIGHRAND(Scale, 0.5)
                        End If
                    Else
                        Return RandomNumbers.RALEIGHRAND(Scale, 0.5)
                    End If

                End If
            Catch
                Return AddinExpress.MSO.ADXExcelError.xlErrorValue
            End Try
        End Function



#End Region

    End Class

End Class
