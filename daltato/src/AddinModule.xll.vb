' Exposes Excel worksheet functions that each return a draw from one statistical distribution by
' passing the cell arguments to the matching RandomNumbers routine with one extra numeric
' argument. Every function reads the same shared flags. When GenerateRandom is set, the extra
' argument is 0.0. Otherwise the calling cell is found and either recorded into the Cells list
' (address, defined name, number format), or compared with the entry at index FlipCell so that
' only that one cell gets Percentil. Every other cell gets 0.5. Any exception becomes #VALUE! in
' the cell.
Imports ADExcel = Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Core
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports AddinExpress.MSO


Partial Public Class XLLRandomNumbers
  Inherits AddinExpress.MSO.ADXXLLModule

  ''' <summary>
  ''' Created on first request by GetContainer rather than in the constructor, so it stays Nothing
  ''' until something asks for it.
  ''' </summary>
  Private components As System.ComponentModel.IContainer

  ''' <summary>
  ''' Lazily creates the component container, so repeated calls return the same instance.
  ''' </summary>
  Public Overrides Function GetContainer() As System.ComponentModel.IContainer

    If components Is Nothing Then
      components = New System.ComponentModel.Container()
    End If

    Return components

  End Function

  ''' <summary>
  ''' Runs when the assembly is registered for COM, and hands the module type to the base class so
  ''' Excel can load it as an XLL add-in.
  ''' </summary>
  <System.Runtime.InteropServices.ComRegisterFunction()> _
  Public Shared Sub RegisterXLL(ByVal t As Type)
    ADXXLLModule.RegisterXLLInternal(t)
  End Sub

  ''' <summary>
  ''' Counterpart of RegisterXLL, run when the assembly is unregistered for COM.
  ''' </summary>
  <System.Runtime.InteropServices.ComUnregisterFunction()> _
  Public Shared Sub UnregisterXLL(ByVal t As Type)
    ADXXLLModule.UnregisterXLLInternal(t)
  End Sub

  Public Sub New()
    MyBase.New()
    'This call is required by the Component Designer.
    InitializeComponent()

    'Add any initialization after the InitializeComponent() call
  End Sub

  ''' <summary>
  ''' Shadows the base property so callers get the module already cast to XLLRandomNumbers. The cast
  ''' throws if the current instance is of another type.
  ''' </summary>
  Public Shared Shadows ReadOnly Property CurrentInstance() As XLLRandomNumbers
    Get
      Return CType(ADXXLLModule.CurrentInstance, XLLRandomNumbers)
    End Get
  End Property


  ''' <summary>
  ''' One entry per cell recorded while RecordCells is set. Address is the R1C1 text that later
  ''' calls compare against. CellName falls back to the address, and NumberFormat falls back to
  ''' "0.000".
  ''' </summary>
  Public Class CellInfoType
    Public Address As String
    Public CellName As String
    Public NumberFormat As String
  End Class

  Friend Partial Class XLLContainer

    ''' <summary>
    ''' Gives the shared worksheet functions access to the running module, needed to ask Excel for
    ''' the calling cell.
    ''' </summary>
    Friend Shared ReadOnly Property _Module() As XLLRandomNumbers
      Get
        Return CType(ADXXLLModule.CurrentInstance, XLLRandomNumbers)
      End Get
    End Property

#Region "Funciones de RandomNumbers"

    ''' <summary> Genera números aleatorios con una distribución Normal. </summary>
    ''' <param name="Mean"> Parámetro </param>
    ''' <param name="StDev"> Parámetro </param>
    Public Shared Function NORMALRAND(ByVal Mean As Object, ByVal StDev As Object) As Object

      Try

        ' Plain random mode skips the caller lookup entirely, so it is the cheapest path and never
        ' touches Cells.
        If GenerateRandom Then

          Return RandomNumbers.NORMALRAND(Mean, StDev, 0.0)

        Else

          ' The caller reference identifies which worksheet cell is being calculated; its R1C1
          ' text is the key used both when recording and when matching FlipCell.
          Dim _ref As ADXExcelRef = _Module.CallWorksheetFunction(ADXExcelWorksheetFunction.Caller)
          Dim cellAddress As String = _ref.ConvertToR1C1Style

          ' Cells is appended in the order Excel calculates the calling cells. Nothing removes an
          ' existing entry, so a cell calculated twice while recording appears twice and shifts
          ' later indexes.
          If RecordCells Then

            Dim cellInfo As New CellInfoType
            cellInfo.Address = cellAddress
            Try
              ' RowFirst and ColumnFirst are zero-based while the sheet's cells indexer is
              ' one-based, hence the +1. For example, RowFirst 0 and ColumnFirst 2 address
              ' cells(1, 3), which is C1. If the lookup throws, for instance because the cell has
              ' no defined name, the address stands in as the name.
              cellInfo.CellName = refAddin.SheetOf(_ref).cells(_ref.RowFirst + 1, _ref.ColumnFirst + 1).Name.NameLocal
            Catch ex As Exception
              cellInfo.CellName = cellAddress
            End Try
            Try
              ' Reads the cell's display format so the recorded value can later be shown the same
              ' way. A failed read leaves "0.000".
              cellInfo.NumberFormat = refAddin.SheetOf(_ref).cells(_ref.RowFirst + 1, _ref.ColumnFirst + 1).NumberFormat
            Catch ex As Exception
              cellInfo.NumberFormat = "0.000"
            End Try
            Cells.Add(cellInfo)
            Return RandomNumbers.NORMALRAND(Mean, StDev, 0.5)

          Else
            ' Both bounds are checked before indexing Cells. With three recorded entries, FlipCell
            ' 1 reaches the address test, while FlipCell 3 or -1 falls straight to 0.5.
            If (FlipCell >= 0) And (FlipCell < Cells.Count) Then
              ' Only the single recorded cell at FlipCell gets Percentil. For example, if
              ' Cells(1).Address is the caller's R1C1 text, this cell gets Percentil, and every
              ' other cell still gets 0.5.
              If Cells(FlipCell).Address = cellAddress Then
                Return RandomNumbers.NORMALRAND(Mean, StDev, Percentil)
              Else
                Return RandomNumbers.NORMALRAND(Mean, StDev, 0.5)
              End If
            Else
              Return RandomNumbers.NORMALRAND(Mean, StDev, 0.5)
            End If

          End If

        End If

      Catch ex As Exception

        ' Any failure above, including bad arguments thrown by RandomNumbers or a failed caller
        ' lookup, shows as #VALUE! in the cell instead of propagating to Excel.
        Return ADXExcelError.Value

      End Try

    End Function



    ''' <summary> Genera números aleatorios con una distribución Uniforme. </summary>
    ''' <param name="Min"> Parámetro </param>
    ''' <param name="Max"> Parámetro </param>
    Public Shared Function UNIFORMRAND(ByVal Min As Object, ByVal Max As Object) As Object

      Try

        ' Same three-way choice as NORMALRAND: 0.0 when GenerateRandom is set, 0.5 while
        ' recording, and Percentil only for the cell at FlipCell.
        If GenerateRandom Then

          Return RandomNumbers.UNIFORMRAND(Min, Max, 0.0)

        Else

          Dim _ref As ADXExcelRef = _Module.CallWorksheetFunction(ADXExcelWorksheetFunction.Caller)
          Dim cellAddress As String = _ref.ConvertToR1C1Style

          If RecordCells Then

            Dim cellInfo As New CellInfoType
            cellInfo.Address = cellAddress
            Try
              cellInfo.CellName = refAddin.SheetOf(_ref).cells(_ref.RowFirst + 1, _ref.ColumnFirst + 1).Name.NameLocal
            Catch ex As Exception
              cellInfo.CellName = cellAddress
            End Try
            Try
              cellInfo.NumberFormat = refAddin.SheetOf(_ref).cells(_ref.RowFirst + 1, _ref.ColumnFirst + 1).NumberFormat
            Catch ex As Exception
              cellInfo.NumberFormat = "0.000"
            End Try
            ' Recording adds to the shared Cells list, so FlipCell indexes span all the
            ' distribution functions in calculation order, not one list per function.
            Cells.Add(cellInfo)
            Return RandomNumbers.UNIFORMRAND(Min, Max, 0.5)

          Else
            ' Out-of-range FlipCell values fall through to 0.5 rather than raising an error.
            If (FlipCell >= 0) And (FlipCell < Cells.Count) Then
              If Cells(FlipCell).Address = cellAddress Then
                Return RandomNumbers.UNIFORMRAND(Min, Max, Percentil)
              Else
                Return RandomNumbers.UNIFORMRAND(Min, Max, 0.5)
              End If
            Else
              Return RandomNumbers.UNIFORMRAND(Min, Max, 0.5)
            End If


          End If

        End If

      Catch ex As Exception

        Return ADXExcelError.Value

      End Try

    End Function


    ''' <summary> Genera números aleatorios con una distribución Log-Logistica. </summary>
    ''' <param name="Location"> Parámetro </param>
    ''' <param name="Scale"> Parámetro </param>
    ''' <param name="Shape"> Parámetro</param>
    Public Shared Function LOGLOGISTICRAND(ByVal Location As Object, ByVal Scale As Object, ByVal Shape As Object) As Object

      Try

        ' Same three-way choice as NORMALRAND, with the three distribution arguments passed
        ' through unchanged.
        If GenerateRandom Then

          Return RandomNumbers.LOGLOGISTICRAND(Location, Scale, Shape, 0.0)

        Else

          Dim _ref As ADXExcelRef = _Module.CallWorksheetFunction(ADXExcelWorksheetFunction.Caller)
          Dim cellAddress As String = _ref.ConvertToR1C1Style

          If RecordCells Then

            Dim cellInfo As New CellInfoType
            cellInfo.Address = cellAddress
            Try
              cellInfo.CellName = refAddin.SheetOf(_ref).cells(_ref.RowFirst + 1, _ref.ColumnFirst + 1).Name.NameLocal
            Catch ex As Exception
              cellInfo.CellName = cellAddress
            End Try
            Try
              cellInfo.NumberFormat = refAddin.SheetOf(_ref).cells(_ref.RowFirst + 1, _ref.ColumnFirst + 1).NumberFormat
            Catch ex As Exception
              cellInfo.NumberFormat = "0.000"
            End Try
            Cells.Add(cellInfo)
            Return RandomNumbers.LOGLOGISTICRAND(Location, Scale, Shape, 0.5)

          Else
            If (FlipCell >= 0) And (FlipCell < Cells.Count) Then
              If Cells(FlipCell).Address = cellAddress Then
                Return RandomNumbers.LOGLOGISTICRAND(Location, Scale, Shape, Percentil)
              Else
                Return RandomNumbers.LOGLOGISTICRAND(Location, Scale, Shape, 0.5)
              End If
            Else
              Return RandomNumbers.LOGLOGISTICRAND(Location, Scale, Shape, 0.5)
            End If

          End If

        End If

      Catch ex As Exception

        ' Errors in LOGLOGISTICRAND surface as #VALUE!, as in the other functions.
        Return ADXExcelError.Value

      End Try

    End Function


    ''' <summary> Genera números aleatorios con una distribución Exponencial. </summary>
    ''' <param name="Scale"> Parámetro </param>
    ''' <param name="Threshold"> Parámetro</param>
    Public Shared Function EXPONENTIALRAND(ByVal Scale As Object, ByVal Threshold As Object) As Object

      Try

        ' Same three-way choice as NORMALRAND; Scale and Threshold are passed through unconverted
        ' as Object values.
        If GenerateRandom Then

          Return RandomNumbers.EXPONENTIALRAND(Scale, Threshold, 0.0)

        Else

          Dim _ref As ADXExcelRef = _Module.CallWorksheetFunction(ADXExcelWorksheetFunction.Caller)
          Dim cellAddress As String = _ref.ConvertToR1C1Style

          If RecordCells Then

            Dim cellInfo As New CellInfoType
            cellInfo.Address = cellAddress
            Try
              cellInfo.CellName = refAddin.SheetOf(_ref).cells(_ref.RowFirst + 1, _ref.ColumnFirst + 1).Name.NameLocal
            Catch ex As Exception
              cellInfo.CellName = cellAddress
            End Try
            Try
              cellInfo.NumberFormat = refAddin.SheetOf(_ref).cells(_ref.RowFirst + 1, _ref.ColumnFirst + 1).NumberFormat
            Catch ex As Exception
              cellInfo.NumberFormat = "0.000"
            End Try
            Cells.Add(cellInfo)
            Return RandomNumbers.EXPONENTIALRAND(Scale, Threshold, 0.5)

          Else
            If (FlipCell >= 0) And (FlipCell < Cells.Count) Then
              If Cells(FlipCell).Address = cellAddress Then
                Return RandomNumbers.EXPONENTIALRAND(Scale, Threshold, Percentil)
              Else
                Return RandomNumbers.EXPONENTIALRAND(Scale, Threshold, 0.5)
              End If
            Else
              Return RandomNumbers.EXPONENTIALRAND(Scale, Threshold, 0.5)
            End If

          End If

        End If

      Catch ex As Exception

        ' Errors in EXPONENTIALRAND surface as #VALUE!, as in the other functions.
        Return ADXExcelError.Value

      End Try

    End Function


    ''' <summary> Genera números aleatorios con una distribución Logistica. </summary>
    ''' <param name="Location"> Parámetro </param>
    ''' <param name="Scale"> Parámetro </param>
    Public Shared Function LOGISTICRAND(ByVal Location As Object, ByVal Scale As Object) As Object

      Try

        ' Same three-way choice as NORMALRAND, with Location and Scale passed through.
        If GenerateRandom Then

          Return RandomNumbers.LOGISTICRAND(Location, Scale, 0.0)

        Else

          Dim _ref As ADXExcelRef = _Module.CallWorksheetFunction(ADXExcelWorksheetFunction.Caller)
          Dim cellAddress As String = _ref.ConvertToR1C1Style

          If RecordCells Then

            Dim cellInfo As New CellInfoType
            cellInfo.Address = cellAddress
            Try
              cellInfo.CellName = refAddin.SheetOf(_ref).cells(_ref.RowFirst + 1, _ref.ColumnFirst + 1).Name.NameLocal
            Catch ex As Exception
              cellInfo.CellName = cellAddress
            End Try
            Try
              cellInfo.NumberFormat = refAddin.SheetOf(_ref).cells(_ref.RowFirst + 1, _ref.ColumnFirst + 1).NumberFormat
            Catch ex As Exception
              cellInfo.NumberFormat = "0.000"
            End Try
            Cells.Add(cellInfo)
            Return RandomNumbers.LOGISTICRAND(Location, Scale, 0.5)

          Else
            ' FlipCell is checked against Cells as it is now, so entries recorded by any of these
            ' functions count toward the index.
            If (FlipCell >= 0) And (FlipCell < Cells.Count) Then
              If Cells(FlipCell).Address = cellAddress Then
                Return RandomNumbers.LOGISTICRAND(Location, Scale, Percentil)
              Else
                Return RandomNumbers.LOGISTICRAND(Location, Scale, 0.5)
              End If
            Else
              Return RandomNumbers.LOGISTICRAND(Location, Scale, 0.5)
            End If

          End If

        End If

      Catch ex As Exception

        Return ADXExcelError.Value

      End Try

    End Function


    ''' <summary> Genera números aleatorios con una distribución Chi-cuadrado. </summary>
    ''' <param name="DF"> Parámetro </param>
    Public Shared Function CHISQUARERAND(ByVal DF As Object) As Object

      Try

        ' The only single-argument function here; it follows the same 0.0, 0.5 or Percentil
        ' selection as the others.
        If GenerateRandom Then

          Return RandomNumbers.CHISQUARERAND(DF, 0.0)

        Else

          Dim _ref As ADXExcelRef = _Module.CallWorksheetFunction(ADXExcelWorksheetFunction.Caller)
          Dim cellAddress As String = _ref.ConvertToR1C1Style

          If RecordCells Then

            Dim cellInfo As New CellInfoType
            cellInfo.Address = cellAddress
            Try
              cellInfo.CellName = refAddin.SheetOf(_ref).cells(_ref.RowFirst + 1, _ref.ColumnFirst + 1).Name.NameLocal
            Catch ex As Exception
              cellInfo.CellName = cellAddress
            End Try
            Try
              cellInfo.NumberFormat = refAddin.SheetOf(_ref).cells(_ref.RowFirst + 1, _ref.ColumnFirst + 1).NumberFormat
            Catch ex As Exception
              cellInfo.NumberFormat = "0.000"
            End Try
            Cells.Add(cellInfo)
            Return RandomNumbers.CHISQUARERAND(DF, 0.5)

          Else
            If (FlipCell >= 0) And (FlipCell < Cells.Count) Then
              If Cells(FlipCell).Address = cellAddress Then
                ' Only the cell whose R1C1 address equals the entry at FlipCell receives Percentil
                ' here.
                Return RandomNumbers.CHISQUARERAND(DF, Percentil)
              Else
                Return RandomNumbers.CHISQUARERAND(DF, 0.5)
              End If
            Else
              Return RandomNumbers.CHISQUARERAND(DF, 0.5)
            End If

          End If

        End If

      Catch ex As Exception

        ' Errors in CHISQUARERAND surface as #VALUE!, as in the other functions.
        Return ADXExcelError.Value

      End Try
    End Function


#End Region

  End Class
End Class
