' Helpers turn Excel cell references into short labels for the add-in's dialogs, and startup code
' sets the ribbon tab caption from the running Excel version. CheckNameLocal and SheetOf split an
' external R1C1 address such as "[Book1]Sheet1!R5C3" into its workbook, sheet, row and column.
' They then look those up through ExcelApp. ShortCellRef turns an R1C1 reference into a compact A1
' string.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing
Imports Extreme.Mathematics
Imports Extreme.Statistics
Imports Extreme.Statistics.Tests
Imports Extreme.Mathematics.LinearAlgebra
Imports Extreme.DataAnalysis
Imports Excel = Microsoft.Office.Interop.Excel
Partial Public Class AddinModule
    Inherits AddinExpress.MSO.ADXAddinModule

    ''' <summary>
    ''' Wraps a raw window handle so it can be passed to Windows Forms calls that take an
    ''' IWin32Window owner.
    ''' </summary>
    Private Class MyWinApiWindow
        Implements IWin32Window
        Public Sub New(ByVal aHandle As IntPtr)
            theHandle = aHandle
        End Sub
        Private theHandle As IntPtr
        Private ReadOnly Property IWin32Window_Handle() As System.IntPtr Implements System.Windows.Forms.IWin32Window.Handle
            Get
                Return theHandle
            End Get
        End Property
    End Class
#Region "common functions in Ribbon for showing on user dialog"
    Private Function CheckNameLocal(ByVal Address As String) As String
        Try
            ' The book name lies between the leading "[" and the first "]". The sheet name lies
            ' between "]" and "!". For "[Book1]Sheet1!R5C3" this gives "Book1" and "Sheet1", then
            ' i=5 and j=3.
            Dim book As String = Address.Substring(1, Address.IndexOf("]") - 1)
            Dim sheet As String = Address.Substring(Address.IndexOf("]") + 1, Address.IndexOf("!") - Address.IndexOf("]") - 1)
            Dim i As Integer = Integer.Parse(Address.Substring(Address.LastIndexOf("R") + 1, Address.LastIndexOf("C") - Address.LastIndexOf("R") - 1))
            Dim j As Integer = Integer.Parse(Address.Substring(Address.LastIndexOf("C") + 1, Address.Length - Address.LastIndexOf("C") - 1))
            Dim name As String = Address
            ' The first lookup gives "Sheet1!$C$5". If it fails, the raw address is kept.
            Try
                name = sheet & "!" & ExcelApp.Workbooks(book).Worksheets(sheet).Cells(i, j).Address
            Catch
            End Try
            ' If the cell has a defined name, its local name replaces the A1 text. Otherwise the
            ' Catch leaves the earlier value.
            Try
                name = ExcelApp.Workbooks(book).Worksheets(sheet).Cells(i, j).Name.NameLocal
            Catch
            End Try
            Return name
        Catch
            Return Address
        End Try
    End Function
    ''' <summary>
    ''' The worksheet of a reference, found by the book and sheet of its R1C1 external address as in
    ''' CheckNameLocal. The reference's SheetId is Excel's own identifier, not a position.
    ''' </summary>
    Friend Function SheetOf(ByVal ref As AddinExpress.MSO.ADXExcelRef) As Object
        Dim Address As String = ref.ConvertToR1C1Style
        Return ExcelApp.Workbooks(Address.Substring(1, Address.IndexOf("]") - 1)).Worksheets(Address.Substring(Address.IndexOf("]") + 1, Address.IndexOf("!") - Address.IndexOf("]") - 1))
    End Function
#End Region
    Private Sub AddinModule_AddinInitialize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.AddinInitialize
        Try
            Dim ExcelVersion As String = ExcelApp.Version
            ' Only the major number is kept, so "15.0" becomes "15". Versions above 14 get the
            ' upper-case caption. Version 14, older versions and values that are not numeric get
            ' the mixed-case caption.
            If ExcelVersion.Contains(".") = True Then ExcelVersion = ExcelVersion.Substring(0, ExcelVersion.IndexOf("."))
            If IsNumeric(ExcelVersion) = True Then
                If CInt(ExcelVersion) <= 14 Then
                    AdxRibbonTabDALTATO.Caption = "Six Sigma tools"
                Else
                    AdxRibbonTabDALTATO.Caption = "SIX SIGMA TOOLS"
                End If
            Else
                AdxRibbonTabDALTATO.Caption = "Six Sigma tools"
            End If
        Catch
        End Try
    End Sub
    Public Function ShortCellRef(ByVal InStr As String) As String
        Try
            Dim tmpaddr As String = InStr
            Try
                tmpaddr = ExcelApp.ConvertFormula(InStr, Excel.XlReferenceStyle.xlR1C1, Excel.XlReferenceStyle.xlA1)
                ' If the conversion gives a plain number instead of a reference, the input is
                ' returned unchanged.
                If IsNumeric(tmpaddr) = True Then
                    tmpaddr = InStr
                End If
            Catch ex As Exception
                tmpaddr = InStr
            End Try
            ' The sheet prefix is dropped only from results longer than 12 characters.
            ' "LongSheetName!$C$5" becomes "C5", while "Sheet1!$C$5" stays "Sheet1!C5" once the
            ' "$" signs are removed.
            If tmpaddr.Length > 12 Then
                If tmpaddr.Contains("!") = True Then
                    Dim Position As Integer = tmpaddr.IndexOf("!")
                    tmpaddr = tmpaddr.Substring(Position + 1, tmpaddr.Length - Position - 1)
                End If
            End If
            If tmpaddr.Contains("$") = True Then tmpaddr = tmpaddr.Replace("$", "")
            Return tmpaddr
        Catch ex As Exception
            Return InStr
        End Try
    End Function
End Class
