''' <summary>
''' Lets the user edit the name, specification limits and target of each output, keeping the typed
''' texts per output in Edits so that switching the list selection loses nothing. ShowSelected saves
''' the boxes for the output being left before it shows the next one. On OK all stored limits are
''' checked and written back, and for position -1 the new output is appended; otherwise neither the
''' outputs nor the list change.
''' </summary>
Public Class frmMCOutput
    Private OutputList As List(Of MCmain.OutputData)
    Private NewOutput As MCmain.OutputData
    Private Position As Integer
    Private Current As MCmain.OutputData
    ' Texts edited per output (Name, LSL, Target, USL); they are stored only on OK.
    Private Edits As New Dictionary(Of MCmain.OutputData, String())

    Public Sub New(ByVal outputs As List(Of MCmain.OutputData), ByVal output As MCmain.OutputData, ByVal position As Integer)
        InitializeComponent()
        OutputList = outputs
        NewOutput = output
        Me.Position = position
        For Each item As MCmain.OutputData In outputs
            lstOutputs.Items.Add(item)
        Next
        ' A new output is listed at the end and joins the list only on OK.
        If output IsNot Nothing AndAlso position = -1 Then lstOutputs.Items.Add(output)
        ' Setting the selection raises SelectedIndexChanged, which already runs ShowSelected; the
        ' explicit call below also covers a Nothing output, where the selection may not change.
        lstOutputs.SelectedItem = output
        ShowSelected()
    End Sub

    Private Sub lstOutputs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstOutputs.SelectedIndexChanged
        ShowSelected()
    End Sub

    Private Sub ShowSelected()
        StoreEdits()
        Current = lstOutputs.SelectedItem
        grpOutput.Enabled = Current IsNot Nothing
        If Current Is Nothing Then Exit Sub
        Dim texts As String() = Nothing
        If Not Edits.TryGetValue(Current, texts) Then
            texts = New String() {Current.Name, LimitText(Current.LSL), LimitText(Current.Target), LimitText(Current.USL)}
        End If
        lblAddress.Text = Current.Address
        txtName.Text = texts(0)
        txtLSL.Text = texts(1)
        txtTarget.Text = texts(2)
        txtUSL.Text = texts(3)
    End Sub

    Private Sub StoreEdits()
        If Current IsNot Nothing Then Edits(Current) = New String() {txtName.Text, txtLSL.Text, txtTarget.Text, txtUSL.Text}
    End Sub

    Private Function LimitText(ByVal value As Double?) As String
        ' The "R" format makes the text parse back to the same Double when OK is pressed without
        ' editing.
        If value.HasValue Then Return value.Value.ToString("R")
        Return ""
    End Function

    Private Function LimitValue(ByVal text As String) As Double?
        If text.Trim = "" Then Return Nothing
        Return CDbl(text)
    End Function

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        StoreEdits()
        ' A limit is a number or left empty (unset); otherwise nothing is stored and the dialog stays open.
        Dim bad As MCmain.OutputData = Edits.FirstOrDefault(Function(edit) edit.Value.Skip(1).Any(Function(t) t.Trim <> "" AndAlso Not IsNumeric(t))).Key
        If bad IsNot Nothing Then
            ' Selecting the offending output stores the current boxes and shows its texts, so the
            ' user sees the bad value.
            lstOutputs.SelectedItem = bad
            MsgBox("The specification limits and target must be numbers or left empty.", MsgBoxStyle.Information, My.Application.Info.Title)
            Exit Sub
        End If
        For Each edit In Edits
            ' A blank name keeps the old one, while a blank limit clears it; outputs that were
            ' never selected have no entry in Edits and stay untouched.
            If edit.Value(0).Trim <> "" Then edit.Key.Name = edit.Value(0).Trim
            edit.Key.LSL = LimitValue(edit.Value(1))
            edit.Key.Target = LimitValue(edit.Value(2))
            edit.Key.USL = LimitValue(edit.Value(3))
        Next
        If NewOutput IsNot Nothing AndAlso Position = -1 Then OutputList.Add(NewOutput)
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
