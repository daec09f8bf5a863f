' Stand-in for Excel itself, the program that hosts the add-in: it opens a workbook from a tab-separated text file,
' creates the add-in from daltato.dll as Excel does (the class of ProgId SixSigmaToolbox.AddinModule and the
' assembly's XLL module), connects both to the Excel stand-in, and shows the ribbon tab above the active sheet.
Public Module Program
    Public Const AddinProgId As String = "SixSigmaToolbox.AddinModule"

    ''' <summary>Excel is no .NET program: the add-in runs in a domain with no entry assembly, so that
    ''' My.Application.Info is the add-in's own.</summary>
    <STAThread>
    Public Sub Main(ByVal args As String())
        Dim excelDomain = AppDomain.CreateDomain("Excel", Nothing, AppDomain.CurrentDomain.SetupInformation)
        excelDomain.SetData("args", args)
        excelDomain.DoCallBack(AddressOf Start)
    End Sub

    Private Sub Start()
        Dim args = CType(AppDomain.CurrentDomain.GetData("args"), String())
        Application.EnableVisualStyles()
        Dim app As New Excel.Application()
        Dim addin As ADXAddinModule = LoadAddin(app)
        If args.Length > 0 Then OpenBook(app, args(0))
        Application.Run(New HostWindow(app, addin))
    End Sub

    ''' <summary>One line a row, one tab-separated field a cell; a field that begins with "=" is a formula.</summary>
    Public Sub OpenBook(ByVal app As Excel.Application, ByVal path As String)
        Dim sheet As Excel.Worksheet = app.ActiveSheet
        app.Calculation = Excel.XlCalculation.xlCalculationManual
        Dim lines = File.ReadAllLines(path)
        For r = 0 To lines.Length - 1
            Dim fields = lines(r).Split(ControlChars.Tab)
            For c = 0 To fields.Length - 1
                If fields(c) <> "" Then sheet.Cells(r + 1, c + 1).Formula = fields(c)
            Next
        Next
        app.Calculation = Excel.XlCalculation.xlCalculationAutomatic
        app.Calculate()
    End Sub

    ''' <summary>As Excel loads a COM add-in and its XLL: creates both modules, then connects them (AddinInitialize).</summary>
    Public Function LoadAddin(ByVal app As Excel.Application) As ADXAddinModule
        Dim assembly = System.Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "daltato.dll"))
        Dim addinType = assembly.GetTypes().First(Function(t) t.GetCustomAttributes(GetType(ProgIdAttribute), False).Cast(Of ProgIdAttribute)().Any(Function(a) a.Value = AddinProgId))
        Dim addin = CType(Activator.CreateInstance(addinType), ADXAddinModule)
        Dim xll = CType(Activator.CreateInstance(assembly.GetTypes().First(Function(t) t.IsSubclassOf(GetType(ADXXLLModule)))), ADXXLLModule)
        xll.ConnectToHost(app)
        addin.ConnectToHost(app)
        Return addin
    End Function
End Module
