''' <summary>
''' Borderless error dialog that shows a message, can be dragged by its title bar and returns OK or
''' Retry through its ShowDialog overload. Its screen position is kept in chybaPos, which is
''' declared outside this class. Load reads it to place the form, Shown fills it on the first
''' display and dragging updates it, so the next dialog opens where the last one was left.
''' </summary>
Public Class FChyba
    Private pos As Point
    Private MouseButtonDown As Boolean = False

    Private Sub TitleBar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TitleBar.MouseDown
        MouseButtonDown = True
        ' Stores the cursor's offset from the form's top-left corner. With Left at 100 and the
        ' cursor at X 130, pos.X is 30, and moving the cursor to 200 puts Left at 170.
        pos.X = Control.MousePosition.X - Me.Left
        pos.Y = Control.MousePosition.Y - Me.Top
    End Sub

    Private Sub TitleBar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TitleBar.MouseMove
        If MouseButtonDown Then
            Me.Left = Control.MousePosition.X - pos.X
            Me.Top = Control.MousePosition.Y - pos.Y
            ' Saving the position while dragging lets the next dialog open at the dragged spot.
            chybaPos.X = Me.Left
            chybaPos.Y = Me.Top
        End If
    End Sub

    Private Sub TitleBar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TitleBar.MouseUp
        If MouseButtonDown Then
            MouseButtonDown = False
            pos.X = 0
            pos.Y = 0
        End If
    End Sub

    ''' <summary>
    ''' The result is OK from BOK, Enter or Escape, and Retry from BSupport.
    ''' </summary>
    Public Shadows Function ShowDialog(ByVal _text As String, Optional ByVal BHelp As Boolean = False)
        lText.Text = _text
        BSupport.Visible = BHelp
        Return MyBase.ShowDialog()
    End Function

    Private Sub BOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BOK.Click
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub BSupport_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles BOK.MouseEnter, BSupport.MouseEnter
        ' The button's image list must hold its normal image at the Tag index and its hover image
        ' right after it.
        sender.ImageIndex = (sender.Tag + 1)
    End Sub

    Private Sub BSupport_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles BOK.MouseLeave, BSupport.MouseLeave
        sender.ImageIndex = sender.Tag
    End Sub

    Private Sub FChyba_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If ((e.KeyCode = Windows.Forms.Keys.Enter) Or (e.KeyCode = Windows.Forms.Keys.Escape)) Then DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub FChyba_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not chybaPos.IsEmpty Then
            Me.StartPosition = FormStartPosition.Manual
            Me.Left = chybaPos.X
            Me.Top = chybaPos.Y
        End If

        ' An image that fails to load is skipped, and the rest of Load still runs.
        On Error Resume Next
        Caption.BackgroundImage = Image.FromFile(AppPath & "/services/chyba_text.gif")


        If IBM Then
            BSupport.Width = 130
            ilSupport.ImageSize = New Size(130, 30)
            ilSupport.Images.Add(Image.FromFile(AppPath & "/services/tl_pomoc_cervene_ibm.gif"))
            ilSupport.Images.Add(Image.FromFile(AppPath & "/services/tl_pomoc_cervene_over_ibm.gif"))
        Else

            ilSupport.Images.Add(Image.FromFile(AppPath & "/services/tl_pomoc_cervene.gif"))
            ilSupport.Images.Add(Image.FromFile(AppPath & "/services/tl_pomoc_cervene_over.gif"))


        End If
        BSupport.ImageIndex = BSupport.Tag
    End Sub

    Private Sub BSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BSupport.Click
        DialogResult = Windows.Forms.DialogResult.Retry
    End Sub

    Private Sub FChyba_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Point.IsEmpty is true only at (0, 0), so a form shown exactly there counts as not yet
        ' recorded.
        If chybaPos.IsEmpty Then
            chybaPos.X = Me.Left
            chybaPos.Y = Me.Top
        End If

    End Sub

    Private Sub Control_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint, TitleBar.Paint
        Dim pen As Pen = New Pen(Color.Black, 1)
        ' The rectangle uses the form's size on both the form and the title bar.
        e.Graphics.DrawRectangle(pen, 0, 0, Me.Width - 1, Me.Height - 1)
        pen.Dispose()

    End Sub


End Class
