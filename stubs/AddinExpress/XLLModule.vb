' Stand-in for the add-in framework's XLL module (AddinExpress.MSO): worksheet functions described by
' ADXExcelFunctionDescriptor components are registered with the Excel stand-in by ConnectToHost.

''' <summary>Error results a worksheet function may return; every name shows as #VALUE!.</summary>
Public Enum ADXExcelError
    Value = 15
    xlerrValue = Value
    ADXExcelErrorValue = Value
    xlErrorValue = Value
    xlError_Value = Value
End Enum

Public Enum ADXExcelWorksheetFunction
    Caller = 89
    xlfCaller = Caller
    XlCaller = Caller
End Enum

Public Class ADXExcelParameterDescriptor
    Inherits ContainedComponent

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub

    Public Property ParameterName As String
    Public Property Description As String
End Class

Public Class ADXExcelFunctionDescriptor
    Inherits ContainedComponent

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub

    Public Property FunctionName As String
    Public Property Description As String
    Public Property IsVolatile As Boolean
    Public ReadOnly Property ParameterDescriptors As New List(Of ADXExcelParameterDescriptor)
End Class

Public Class ADXExcelFunctionCategory
    Inherits ContainedComponent

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
    End Sub

    Public Property CategoryName As String
    Public ReadOnly Property FunctionDescriptors As New List(Of ADXExcelFunctionDescriptor)
End Class

''' <summary>A reference to cells: Excel's own identifier of the sheet (not its position), zero-based rows and columns.</summary>
Public Class ADXExcelRef
    Private ReadOnly _book As String
    Private ReadOnly _sheet As String

    Public Sub New(ByVal book As String, ByVal sheet As String, ByVal sheetId As Integer, ByVal rowFirst As Integer, ByVal rowLast As Integer, ByVal columnFirst As Integer, ByVal columnLast As Integer)
        _book = book
        _sheet = sheet
        Me.SheetId = sheetId
        Me.RowFirst = rowFirst
        Me.RowLast = rowLast
        Me.ColumnFirst = columnFirst
        Me.ColumnLast = columnLast
    End Sub

    Public ReadOnly Property SheetId As Integer
    Public ReadOnly Property RowFirst As Integer
    Public ReadOnly Property RowLast As Integer
    Public ReadOnly Property ColumnFirst As Integer
    Public ReadOnly Property ColumnLast As Integer

    ''' <summary>For example "[Book1]Sheet1!R2C3", or "[Book1]Sheet1!R2C3:R4C5" for several cells.</summary>
    Public Function ConvertToR1C1Style() As String
        Dim address As String = String.Format("[{0}]{1}!R{2}C{3}", _book, _sheet, RowFirst + 1, ColumnFirst + 1)
        If RowLast <> RowFirst OrElse ColumnLast <> ColumnFirst Then address &= String.Format(":R{0}C{1}", RowLast + 1, ColumnLast + 1)
        Return address
    End Function
End Class

Public Class ADXXLLModule
    Inherits Component

    Private Shared _current As ADXXLLModule
    Private _excel As Excel.Application

    Public Property AddinName As String

    Public Shared ReadOnly Property CurrentInstance As ADXXLLModule
        Get
            Return _current
        End Get
    End Property

    Public Overridable Function GetContainer() As IContainer
        Return Nothing
    End Function

    ' No XLL registration here: the host creates the module itself.
    Public Shared Sub RegisterXLLInternal(ByVal t As Type)
    End Sub

    Public Shared Sub UnregisterXLLInternal(ByVal t As Type)
    End Sub

    ''' <summary>
    ''' What the host does when Excel loads the XLL: registers each function of the module's categories.
    ''' A formula calling FunctionName runs the Public Shared function of that name in the module's
    ''' nested XLLContainer class.
    ''' </summary>
    Public Sub ConnectToHost(ByVal application As Object)
        _excel = CType(application, Excel.Application)
        _current = Me
        Dim container As Type = Me.GetType().GetNestedType("XLLContainer", BindingFlags.Public Or BindingFlags.NonPublic)
        For Each category In GetContainer().Components.OfType(Of ADXExcelFunctionCategory)()
            For Each descriptor In category.FunctionDescriptors
                Dim method As MethodInfo = container.GetMethod(descriptor.FunctionName, BindingFlags.Public Or BindingFlags.Static)
                If method Is Nothing Then Continue For
                Dim names As String() = descriptor.ParameterDescriptors.Select(Function(p) p.ParameterName).ToArray()
                _excel.RegisterFunction(descriptor.FunctionName, names, Function(args) CallFunction(method, args))
            Next
        Next
    End Sub

    ''' <summary>Only Caller is asked for: the cell whose formula is being calculated.</summary>
    Public Function CallWorksheetFunction(ByVal func As ADXExcelWorksheetFunction) As ADXExcelRef
        Dim cell As Excel.Range = _excel.Caller
        Dim sheet As Excel.Worksheet = cell.Worksheet
        Return New ADXExcelRef(sheet.Parent.Name, sheet.Name, sheet.GetHashCode(), cell.Row - 1, cell.Row + cell.Rows.Count - 2, cell.Column - 1, cell.Column + cell.Columns.Count - 2)
    End Function

    ''' <summary>
    ''' Missing trailing arguments come as Missing; an array parameter gets a lone value as a 1x1 array;
    ''' an ADXExcelError result or a call that fails shows as #VALUE!.
    ''' </summary>
    Private Shared Function CallFunction(ByVal method As MethodInfo, ByVal args As Object()) As Object
        Dim parameters = method.GetParameters()
        If args.Length > parameters.Length Then Return Excel.XlCVError.xlErrValue
        Dim values(parameters.Length - 1) As Object
        For i = 0 To parameters.Length - 1
            values(i) = If(i < args.Length, args(i), Missing.Value)
            If parameters(i).ParameterType.IsArray AndAlso Not TypeOf values(i) Is Array Then
                Dim cell(0, 0) As Object
                cell(0, 0) = values(i)
                values(i) = cell
            End If
        Next
        Try
            Dim result As Object = method.Invoke(Nothing, values)
            If TypeOf result Is ADXExcelError Then Return Excel.XlCVError.xlErrValue
            Return result
        Catch
            Return Excel.XlCVError.xlErrValue
        End Try
    End Function
End Class
