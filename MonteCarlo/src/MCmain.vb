Public Class MCmain

    ''' <summary>
    ''' An output cell of the simulation: its values, its specification limits (Nothing when
    ''' unset) and the tornado effects of the random cells on it.
    ''' </summary>
    Public Class OutputData
        Public Address As String = ""
        Public Name As String = ""
        Public Cell As Excel.Range
        Public NumberFormat As String = "General"
        Public Run As New List(Of Double)
        Public RunNV As Extreme.Statistics.NumericalVariable
        Public TornadoEffects As New List(Of TornadoData)
        Public LSL As Double?
        Public Target As Double?
        Public USL As Double?

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' Change of an output when one random cell is set to its 2.5% (Low) and 97.5% (High) value.
    ''' </summary>
    Public Class TornadoData
        Public Cell As String
        Public CellName As String
        Public NumberFormat As String
        Public Low As Double
        Public High As Double
        Public NonLinear As Boolean
    End Class

    ''' <summary>
    ''' Formats a value with an Excel number format; "General" shows up to 6 significant digits.
    ''' </summary>
    Public Shared Function FormatValue(ByVal value As Double, ByVal numberFormat As String) As String
        If String.IsNullOrEmpty(numberFormat) OrElse numberFormat.Equals("General", StringComparison.OrdinalIgnoreCase) Then
            Return value.ToString("G6")
        End If
        Try
            Return value.ToString(numberFormat)
        Catch
            Return value.ToString("G6")
        End Try
    End Function

End Class
