' Adds registration, startup and command handlers to the Excel add-in module. The constructor sets
' default iteration counts, gives XLLRandomNumbers a reference to this module, checks for an MSI
' update when more than 90 days have passed since the last check, and wraps the Excel main window.
' The Identify handler gathers numbers from the selection or a prompted range and passes them to a
' distribution-fitting form. Each Define handler starts a formula in the active cell and then
' opens Excel's Function Wizard.
Imports System.Runtime.InteropServices
Imports AddinExpress.MSO

Partial Public Class AddinModule
  Inherits AddinExpress.MSO.ADXAddinModule

  Private Outputs As New List(Of MonteCarlo.MCmain.OutputData)

  ''' <summary>
  ''' Creates the container on first request, so later calls return that same instance.
  ''' </summary>
  Public Overrides Function GetContainer() As System.ComponentModel.IContainer
    If components Is Nothing Then
      components = New System.ComponentModel.Container
    End If
    Return components
  End Function

  ''' <summary>
  ''' COM registration and unregistration pass the type straight to the Add-in Express helpers.
  ''' </summary>
  <ComRegisterFunction()> _
  Public Overloads Shared Sub AddinRegister(ByVal t As Type)
    ADXAddinModule.ADXRegister(t)
  End Sub

  <ComUnregisterFunction()> _
  Public Overloads Shared Sub AddinUnregister(ByVal t As Type)
    ADXAddinModule.ADXUnregister(t)
  End Sub

  Public Overrides Sub UninstallControls()
    MyBase.UninstallControls()
  End Sub

#Region "Add-in Express automatic code"

  Public Sub New()
    MyBase.New()
    System.Windows.Forms.Application.EnableVisualStyles()
    InitializeComponent()
    ' Both iteration controls start with the same default of 10000.
    MCIterations.Text = "10000"
    AdxCommandBarIterations.Text = "10000"
    Extreme.License.AllowDesignTimeLicenseAtRuntime = True
    XLLRandomNumbers.refAddin = Me
    Try
      ' The stamp is saved before the update check, so a declined or failed update is not offered
      ' again until another 90 days pass.
      If DateDiff(DateInterval.Day, My.Settings.CheckForUpdate, Now) > 90 Then
        My.Settings.CheckForUpdate = Now
        If Me.IsMSINetworkDeployed() And Me.IsMSIUpdatable() Then
          Dim updateLocation As String = Me.CheckForMSIUpdates()
          ' An empty location means no update was found, and the user is not prompted.
          If Not String.IsNullOrEmpty(updateLocation) AndAlso MsgBox("A new version of the " & My.Application.Info.Title & " was detected. Would you like to install the update?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, My.Application.Info.Title) = MsgBoxResult.Yes Then
            Dim browserPath As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), "Internet Explorer\iexplore.exe")
            ' Both paths are quoted so that spaces in them survive on the command line.
            Me.CreateProcess("""" & browserPath & """ """ & updateLocation & """")
          End If
        End If
      End If
      ' Hwnd is read through late binding and converted to a handle. An exception earlier in this
      ' Try, such as one from the update check, skips this line, and the error is discarded.
      ExcelWindow = New MyWinApiWindow(CType(CLng(CObj(ExcelApp).Hwnd), IntPtr))
    Catch ex As Exception
    End Try
  End Sub

#End Region

  ' Singleton instance of the add-in. You will use this instance as an "entry point" to access other 
  ' members of the add-in from your code:
  ' sAddinName.CurrentInstance.{AddinModuleMember}
  Public Shadows Shared ReadOnly Property CurrentInstance() As AddinModule
    Get
      Return CType(AddinExpress.MSO.ADXAddinModule.CurrentInstance, AddinModule)
    End Get
  End Property

  ' Strongly typed reference to the hosting application (Excel)
  Public Shadows ReadOnly Property ExcelApp() As Excel._Application
    Get
      Return Me.HostApplication
    End Get
  End Property

#Region "MCIdentify Event Handler"
  Private Sub IdDist() Handles MCIdentify.OnClick, AdxCommandBarIdentify.Click
    Try
      Dim myRange As Excel.Range = ExcelApp.Selection
      ' A single cell counts as no real selection, so a range is requested instead.
      If myRange.Count <= 1 Then
        ' Type 8 makes the box return a Range. Cancelling returns False, which ends the
        ' handler without a message.
        Dim inputResult As Object = ExcelApp.InputBox("Select a data range", "Identify distribution", , , , , , 8)
        If TypeOf inputResult Is Boolean Then Exit Sub
        myRange = inputResult
      End If
      ' COUNT counts numeric cells only, so a range holding three numbers and a label gives 3.
      Dim UR As Long = ExcelApp.Application.WorksheetFunction.Count(myRange)
      Dim UsedCell As Excel.Range = ExcelApp.ActiveSheet.Cells.SpecialCells(Excel.XlCellType.xlCellTypeLastCell, Type.Missing)
      If UR > 10000 Then
        MsgBox("Too large data range, function will exit.", MsgBoxStyle.Information, System.Windows.Forms.Application.ProductName)
        Exit Sub
      ElseIf UR > 1 Then
        Dim data As New List(Of Double)
        For k = 1 To myRange.Areas.Count
          Dim lastRow As Integer = UsedCell.Row
          ' Each area is read up to the smaller of its own size and the last used cell's row and
          ' column. For example, a 200-row area whose sheet ends at row 120 reads 120 rows.
          If (lastRow > myRange.Areas.Item(k).Rows.Count) Then lastRow = myRange.Areas.Item(k).Rows.Count
          Dim lastColumn As Integer = UsedCell.Column
          If (lastColumn > myRange.Areas.Item(k).Columns.Count) Then lastColumn = myRange.Areas.Item(k).Columns.Count
          For i = 1 To lastRow
            For j = 1 To lastColumn
              ' The stored value is read, so the number format and column width do not change it.
              Dim cellValue As Object = myRange.Areas.Item(k)(i, j).Value2
              If cellValue IsNot Nothing Then
                ' Numeric text is converted; any other value type is skipped.
                If TypeOf cellValue Is Double OrElse (TypeOf cellValue Is String AndAlso IsNumeric(cellValue)) Then
                  data.Add(CDbl(cellValue))
                End If
              End If
            Next
          Next
        Next
        Dim x As New Extreme.Statistics.NumericalVariable(data.ToArray)
        ' At least two values with nonzero spread are needed. A column of identical values has a
        ' standard deviation of 0 and gets the message instead.
        If x.Length > 1 And x.StandardDeviation > 0 Then
          ' The form receives Excel's list separator.
          Dim IdDistForm As New MonteCarlo.frmIddist(CStr(ExcelApp.International(Excel.XlApplicationInternational.xlListSeparator)))
          With IdDistForm
            .Data = x
            .ShowDialog()
          End With
        Else
          MsgBox("No distribution could be fitted to the data set.", MsgBoxStyle.Information, My.Application.Info.Title)
        End If
      Else
        MsgBox("Not enough data to fit a distribution.", MsgBoxStyle.Information, My.Application.Info.Title)
      End If
    Catch ex As Exception
      ' Any COM or conversion error is shown to the user rather than rethrown.
      MsgBox(ex.Message, MsgBoxStyle.Exclamation, My.Application.Info.Title)
    End Try
  End Sub
#End Region

#Region "MCDefineInput Event Handler"
  Private Sub DefineInput() Handles AdxCommandBarDefineInput.Click
    Try
      ' Opens the wizard with no formula in the cell; any failure is ignored.
      ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
    Catch
    End Try
  End Sub
#End Region

  Private Sub DefineNormal() Handles MCNormal.OnClick
    Try
      ' Puts the start of the formula in the active cell before the wizard is shown; any failure
      ' is silently ignored.
      ExcelApp.ActiveCell.Formula = "=NORMALRAND("
      ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
    Catch
    End Try
  End Sub

  Private Sub DefineUniform() Handles MCUniform.OnClick
    Try
      ' Same pattern as the normal handler, for the uniform function.
      ExcelApp.ActiveCell.Formula = "=UNIFORMRAND("
      ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
    Catch
    End Try
  End Sub

  Private Sub DefineDiscreteUniform() Handles MCDiscreteUniform.OnClick
    Try
      ' Same pattern, for the discrete uniform function.
      ExcelApp.ActiveCell.Formula = "=DISCRETEUNIFORMRAND("
      ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
    Catch
    End Try
  End Sub

  Private Sub DefineDiscreteTriangular() Handles MCDiscreteTriangular.OnClick
    Try
      ' Same pattern, for the discrete triangular function.
      ExcelApp.ActiveCell.Formula = "=DISCRETETRIANGULARRAND("
      ExcelApp.Dialogs(Excel.XlBuiltInDialog.xlDialogFunctionWizard).Show()
    Catch
    End Try
  End Sub

End Class
