''' <summary>
''' The add-in joined to a workbook of the Excel stand-in as ExcelHost joins it; a ribbon control is clicked by its
''' caption and each window that opens meanwhile is handed to the test's answer and noted in Seen; a message box
''' left unanswered gets OK.
''' </summary>
Public MustInherit Class AddinHost
    Protected ReadOnly App As New Excel.Application()
    Protected ReadOnly Addin As New AddinModule()
    Protected ReadOnly Xll As New XLLRandomNumbers()
    Protected ReadOnly Sheet As Excel.Worksheet = App.ActiveSheet
    ''' <summary>Message boxes by their message, other windows by their type name.</summary>
    Protected ReadOnly Seen As New List(Of String)

    Protected Sub New()
        XLLRandomNumbers.GenerateRandom = True
        Xll.ConnectToHost(App)
        Addin.ConnectToHost(App)
    End Sub

    Protected Function Ribbon(Of T As ADXRibbonControl)(caption As String) As T
        Dim all As New List(Of ADXRibbonControl)(Addin.GetContainer().Components.OfType(Of ADXRibbonTab)())
        For i = 0 To Integer.MaxValue
            If i = all.Count Then Exit For
            If TypeOf all(i) Is ADXRibbonContainer Then all.AddRange(CType(all(i), ADXRibbonContainer).Controls)
        Next
        Return all.OfType(Of T).First(Function(c) c.Caption = caption)
    End Function

    Protected Sub Click(caption As String, Optional answer As Action(Of Form) = Nothing)
        Dim known As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form)())
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each f In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Visible AndAlso known.Add(x)).ToArray()
                                           Dim text = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                                           Seen.Add(If(text Is Nothing, f.GetType().Name, CStr(text.GetValue(f))))
                                           If answer IsNot Nothing Then answer(f)
                                           If text IsNot Nothing AndAlso f.DialogResult = DialogResult.None Then f.DialogResult = DialogResult.OK
                                       Next
                                   End Sub
            timer.Start()
            Ribbon(Of ADXRibbonButton)(caption).PerformClick()
        End Using
    End Sub

    ''' <summary>A control of a form by its field name, or else by its Name.</summary>
    Protected Shared Function Part(Of T As Control)(f As Form, name As String) As T
        Dim field = f.GetType().GetProperty(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic)
        Return CType(If(field Is Nothing, f.Controls.Find(name, True)(0), field.GetValue(f)), T)
    End Function

    Protected Shared Sub Press(f As Form, button As String)
        Part(Of Button)(f, button).PerformClick()
    End Sub

    Protected Sub Formulas(ParamArray cells As String())
        For i = 0 To cells.Length - 1 Step 2
            Sheet.Range(cells(i)).Formula = cells(i + 1)
        Next
    End Sub

    ''' <summary>Adds the selected cells as outputs, the options (a fixed seed), then runs the simulation.</summary>
    Protected Function Simulate(outputs As String, iterations As String, Optional copyData As Boolean = False) As List(Of MonteCarlo.MCmain.OutputData)
        Click("Monte Carlo options", Sub(f)
                                         Part(Of RadioButton)(f, "radioUseOwnSeed").Checked = True
                                         Part(Of Control)(f, "txtSeedValue").Text = "1"
                                         Part(Of CheckBox)(f, "chkCopySimData").Checked = copyData
                                         Press(f, "btnOK")
                                     End Sub)
        Sheet.Range(outputs).Select()
        Click("Add output", Sub(f) Press(f, "btnOK"))
        Ribbon(Of ADXRibbonComboBox)("Iterations").Text = iterations
        Dim results As New List(Of MonteCarlo.MCmain.OutputData)
        Click("Run simulation", Sub(f)
                                    If TypeOf f Is MonteCarlo.frmMCResults Then
                                        results.AddRange(Part(Of ComboBox)(f, "cboOutput").Items.Cast(Of MonteCarlo.MCmain.OutputData)())
                                        Press(f, "btnClose")
                                    ElseIf f.GetType().Name = "MessageBoxForm" Then
                                        f.DialogResult = DialogResult.Yes
                                    End If
                                End Sub)
        Return results
    End Function
End Class
