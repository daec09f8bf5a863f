''' <summary>
''' The user writes a message; Send opens the system's mail program with it, addressed to the
''' address given, the subject made of Title and Version.
''' </summary>
Public Class frmSendEmail
    Private ReadOnly address As String

    Public Property Title As String
    Public Property Version As String

    Public Sub New(ByVal address As String)
        InitializeComponent()
        Me.address = address
    End Sub

    Private Sub frmSendEmail_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        lblTo.Text = "To: " & address
        lblSubject.Text = "Subject: " & Title & " " & Version
    End Sub

    Private Sub btnSend_Click(sender As Object, e As System.EventArgs) Handles btnSend.Click
        Try
            System.Diagnostics.Process.Start("mailto:" & address & "?subject=" & Uri.EscapeDataString(Title & " " & Version) & "&body=" & Uri.EscapeDataString(txtMessage.Text))
            Close()
        Catch ex As System.ComponentModel.Win32Exception
            ' No program is registered for mailto: links. The form stays open and keeps the message.
            MsgBox("No e-mail program could be started. Please send your message to " & address & ".", MsgBoxStyle.Information, Title)
        End Try
    End Sub
End Class
