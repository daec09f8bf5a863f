''' <summary>
''' Drives frmIddist and frmSendEmail modally from their Shown events and looks up their controls by
''' name. Fits builds an exactly normal-shaped sample, copies the top-ranked formula through the
''' clipboard and returns the fit list. The email test uses a timer to close any other open form
''' while Send runs.
''' </summary>
Public Class ScreensTests
    Private Shared Function Find(Of T As Control)(ByVal frm As Form, ByVal name As String) As T
        ' The search includes nested controls, and indexing (0) throws if no control has that
        ' name.
        Return CType(frm.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Shows frmIddist with normal quantiles at (i - 0.5) / 100 of the given mean and standard
    ''' deviation 2, copies the selected formula and closes.
    ''' </summary>
    Private Shared Function Fits(ByVal mean As Double, Optional ByRef copied As String = Nothing) As ListViewItem()
        Dim frm As New frmIddist(";")
        ' Quantiles at (i - 0.5)/100 never reach the tails, so the fitted deviation comes out as
        ' 1.99728 rather than 2.
        frm.Data = New Extreme.Statistics.NumericalVariable(Enumerable.Range(1, 100).Select(Function(i) MathNet.Numerics.Distributions.Normal.InvCDF(mean, 2, (i - 0.5) / 100)).ToArray)
        Dim text As String = Nothing
        AddHandler frm.Shown, Sub()
                                  Find(Of Button)(frm, "btnCopy").PerformClick()
                                  ' The clipboard is read before btnClose, while the dialog is
                                  ' still open.
                                  text = Clipboard.GetText()
                                  Find(Of Button)(frm, "btnClose").PerformClick()
                              End Sub
        frm.ShowDialog()
        copied = text
        Return Find(Of ListView)(frm, "lvFits").Items.Cast(Of ListViewItem).ToArray
    End Function

    <Fact>
    Public Sub IddistRanksTheDrawnLawFirstAndCopiesItsFormula()
        Dim copied As String = Nothing
        Dim items = Fits(10, copied)
        Assert.Equal("Normal", items(0).Text)
        ' The formula separator is the ";" passed to the constructor.
        Assert.Equal("=NORMALRAND(10;1.99728)", items(0).SubItems(3).Text)
        Assert.Equal("=NORMALRAND(10;1.99728)", copied)
        Assert.Contains(items, Function(i) i.SubItems(3).Text = "=GAMMARAND(0.417063;23.9772;0)")
    End Sub

    <Fact>
    Public Sub IddistLeavesOutPositiveLawsForDataNotAllPositive()
        ' With mean 1 and deviation 2 the sample holds negative values, so only these four laws
        ' remain.
        Assert.Equal({"Laplace", "Logistic", "Normal", "Uniform"}, Fits(1).Select(Function(i) i.Text).OrderBy(Function(n) n))
    End Sub

    <Fact>
    Public Sub SendEmailWithoutMailProgramSaysSoAndStaysOpen()
        Dim frm As New frmSendEmail("support@feedback.example") With {.Title = "Tools", .Version = "Version 1.2"}
        Dim boxCaption As String = Nothing, stillOpen As Boolean
        ' Closes the message box that Send opens (Mono shows it as a form of its own).
        Dim timer As New Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   ' Every form other than frm is treated as the message box, and
                                   ' its caption is recorded before it is closed.
                                   For Each f In Application.OpenForms.Cast(Of Form).Where(Function(o) o IsNot frm).ToArray
                                       boxCaption = f.Text
                                       f.Close()
                                   Next
                               End Sub
        AddHandler frm.Shown, Sub()
                                  Find(Of TextBox)(frm, "txtMessage").Text = "Hello"
                                  timer.Start()
                                  Find(Of Button)(frm, "btnSend").PerformClick()
                                  timer.Stop()
                                  stillOpen = frm.Visible
                                  frm.Close()
                              End Sub
        frm.ShowDialog()
        ' The message box caption is expected to come from the Title set on the form.
        Assert.Equal("Tools", boxCaption)
        Assert.True(stillOpen)
    End Sub
End Class
