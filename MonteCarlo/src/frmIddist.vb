''' <summary>
''' Fits the continuous laws of the Random input menu to Data, ranks them by the Anderson-Darling
''' statistic, best first, and gives for each the worksheet formula that draws from it.
''' </summary>
Public Class frmIddist
    Private ReadOnly listSeparator As String

    Public Property Data As Extreme.Statistics.NumericalVariable

    ''' <param name="listSeparator">Excel's list separator, which joins the formula's arguments.</param>
    Public Sub New(ByVal listSeparator As String)
        InitializeComponent()
        Me.listSeparator = listSeparator
    End Sub

    Private Sub frmIddist_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim x As Double() = Data.ToArray
        Dim fits As New List(Of ListViewItem)
        ' Each law: its name, the add-in's worksheet function and that function's arguments, made
        ' from the fitted parameters; thresholds are 0. A law whose fit fails is left out.
        Dim add = Sub(law As String, func As String, names As String, fit As Func(Of Double(), Extreme.Statistics.Distributions.FittedDistribution), args As Func(Of Double(), Double()))
                      Try
                          Dim f = fit(x)
                          Dim values As String() = Array.ConvertAll(args(f.Parameters), Function(v) v.ToString("G6"))
                          Dim item As New ListViewItem(law)
                          item.Tag = f.AndersonDarling(x)
                          item.SubItems.Add(CDbl(item.Tag).ToString("G4"))
                          item.SubItems.Add(String.Join(", ", names.Split(","c).Select(Function(n, i) n & " = " & values(i))))
                          item.SubItems.Add("=" & func & "(" & String.Join(listSeparator, values) & ")")
                          fits.Add(item)
                      Catch
                      End Try
                  End Sub
        add("Normal", "NORMALRAND", "Mean,StDev", AddressOf Extreme.Statistics.Distributions.FittedDistribution.Normal, Function(p) p)
        add("Logistic", "LOGISTICRAND", "Location,Scale", AddressOf Extreme.Statistics.Distributions.FittedDistribution.Logistic, Function(p) p)
        add("Laplace", "LAPLACERAND", "Location,Scale", AddressOf Extreme.Statistics.Distributions.FittedDistribution.Laplace, Function(p) p)
        add("Uniform", "UNIFORMRAND", "Min,Max", AddressOf Extreme.Statistics.Distributions.FittedDistribution.Uniform, Function(p) p)
        ' These laws need positive data.
        If Data.Minimum > 0 Then
            add("Lognormal", "LOGNORMALRAND", "Location,Scale,Threshold", AddressOf Extreme.Statistics.Distributions.FittedDistribution.Lognormal, Function(p) {p(0), p(1), 0})
            add("Exponential", "EXPONENTIALRAND", "Scale,Threshold", AddressOf Extreme.Statistics.Distributions.FittedDistribution.Exponential, Function(p) {p(0), 0})
            add("Gamma", "GAMMARAND", "Scale,Shape,Threshold", AddressOf Extreme.Statistics.Distributions.FittedDistribution.Gamma, Function(p) {p(1), p(0), 0})
            add("Weibull", "WEIBULLRAND", "Shape,Scale,Threshold", AddressOf Extreme.Statistics.Distributions.FittedDistribution.Weibull, Function(p) {p(0), p(1), 0})
            add("Rayleigh", "RALEIGHRAND", "Scale", AddressOf Extreme.Statistics.Distributions.FittedDistribution.Rayleigh, Function(p) p)
        End If
        lvFits.Items.AddRange(fits.OrderBy(Function(i) CDbl(i.Tag)).ToArray)
        If lvFits.Items.Count > 0 Then lvFits.Items(0).Selected = True
        lblInfo.Text = String.Format("{0} values. Best fit first (smallest Anderson-Darling statistic).", Data.Length)
    End Sub

    Private Sub btnCopy_Click(sender As Object, e As System.EventArgs) Handles btnCopy.Click
        If lvFits.SelectedItems.Count > 0 Then Clipboard.SetText(lvFits.SelectedItems(0).SubItems(3).Text)
    End Sub
End Class
