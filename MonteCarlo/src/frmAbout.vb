''' <summary>
''' Shows the add-in's title, version and copyright; OK closes.
''' </summary>
Public Class frmAbout

    ''' <summary>
    ''' Setting Title changes both the label and the window caption, which becomes "About " plus the
    ''' title; the getter returns only the label text, so the caption is never read back.
    ''' </summary>
    Public Property Title As String
        Get
            Return lblTitle.Text
        End Get
        Set(value As String)
            lblTitle.Text = value
            Text = "About " & value
        End Set
    End Property

    Public Property Version As String
        Get
            Return lblVersion.Text
        End Get
        Set(value As String)
            lblVersion.Text = value
        End Set
    End Property

    Public Property Copyright As String
        Get
            Return lblCopyright.Text
        End Get
        Set(value As String)
            lblCopyright.Text = value
        End Set
    End Property
End Class
