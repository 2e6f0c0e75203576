' Shows how far the replay of the tasks done before has come.
Public Class FProgress
    Inherits Form
    Friend ProgressBar As New ProgressBar

    Public Sub New()
        Text = "edu-learning"
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
        ControlBox = False
        StartPosition = FormStartPosition.CenterScreen
        TopMost = True
        ClientSize = New Size(300, 40)
        ProgressBar.SetBounds(10, 10, 280, 20)
        Controls.Add(ProgressBar)
    End Sub

    ''' <summary>
    ''' Set max before position: ProgressBar.Value throws ArgumentOutOfRangeException for a value
    ''' outside Minimum..Maximum, and Maximum starts at 100.
    ''' </summary>
    Public WriteOnly Property max() As Integer
        Set(ByVal value As Integer)
            ProgressBar.Maximum = value
        End Set
    End Property

    Public WriteOnly Property position() As Integer
        Set(ByVal value As Integer)
            ProgressBar.Value = value
        End Set
    End Property
End Class
