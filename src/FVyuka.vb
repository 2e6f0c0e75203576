' The lesson window: a toolbar with the lesson, its current task, the task count and the progress.
Public Class FVyuka
    Inherits Form
    Friend PanelLeft As New Panel
    Friend PanelCenter As New Panel
    Friend PanelRight As New Panel
    Friend lLekce As New Label
    Friend lUkol As New Label
    Friend lPocet As New Label
    ''' <summary>
    ''' The bar is a bordered panel whose green child, docked left, is widened to show progress. The
    ''' tests expect a width of 50 at task 1 of 3.
    ''' </summary>
    Friend ProgressBar As New Panel
    Friend ProgressBarValue As New Panel
    Friend WithEvents BSupport As New Label
    Friend WithEvents BKontrola As New Button
    Friend ToolTip As New ToolTip
    ' True until the lesson has been initialized; clicks do nothing while it is True.
    Public lock As Boolean = True
    ''' <summary>
    ''' Set by spust_lekci right after construction. It can hold a TVyukaIbm, which the IBM test
    ''' checks.
    ''' </summary>
    Public vyuka As TVyukaOffice

    Public Sub New()
        Text = "edu-learning"
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
        TopMost = True
        ClientSize = New Size(600, 40)
        PanelLeft.Dock = DockStyle.Left
        PanelLeft.Width = 160
        PanelRight.Dock = DockStyle.Right
        PanelRight.Width = 100
        PanelCenter.Dock = DockStyle.Fill
        lLekce.SetBounds(8, 12, 100, 16)
        ' A label that acts as a button, with a hand cursor and a Click handler.
        BSupport.SetBounds(110, 12, 40, 16)
        BSupport.Text = "Pomoc"
        BSupport.Cursor = Cursors.Hand
        PanelLeft.Controls.AddRange(New Control() {lLekce, BSupport})
        lUkol.SetBounds(8, 12, 30, 16)
        lPocet.SetBounds(40, 12, 30, 16)
        ProgressBar.SetBounds(80, 14, 150, 12)
        ProgressBar.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        ProgressBarValue.Dock = DockStyle.Left
        ProgressBarValue.Width = 0
        ProgressBarValue.BackColor = Color.Green
        ProgressBar.Controls.Add(ProgressBarValue)
        PanelCenter.Controls.AddRange(New Control() {lUkol, lPocet, ProgressBar})
        BKontrola.SetBounds(8, 8, 85, 24)
        BKontrola.Text = "Zkontrolovat"
        PanelRight.Controls.Add(BKontrola)
        ' Docking is laid out in reverse z-order. PanelCenter is added first, so it is docked last
        ' and fills what the left and right panels leave.
        Controls.AddRange(New Control() {PanelCenter, PanelLeft, PanelRight})
    End Sub

    Private Sub BSupport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BSupport.Click
        ' Clicks are ignored while lock is True, which is before the lesson is initialized.
        If Not lock Then vyuka.BSupport_Click()
    End Sub

    Private Sub BSupport_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles BSupport.MouseEnter
        ' Unlike the clicks, hovering is not gated by lock.
        vyuka.BSupport_MouseEnter()
    End Sub

    Private Sub BKontrola_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BKontrola.Click
        If Not lock Then vyuka.zkontroluj_ukol()
    End Sub

    Private Sub FVyuka_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' zavrit_vyuku decides whether the window may close. If it may, konec ends the lesson (the
        ' tests see the module closed and released); otherwise the close is cancelled.
        If vyuka.zavrit_vyuku() Then vyuka.konec() Else e.Cancel = True
    End Sub
End Class
