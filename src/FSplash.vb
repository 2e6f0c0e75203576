' The look shared by the short message boxes: a message and a row of buttons, OK or Ano/Ne.
Public MustInherit Class FSplash
    Inherits Form
    Friend message As New Label

    Protected Sub New(ByVal titulek As String, ByVal ParamArray tlacitka() As DialogResult)
        Text = titulek
        FormBorderStyle = Windows.Forms.FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        MaximizeBox = False
        MinimizeBox = False
        TopMost = True
        ClientSize = New Size(300, 130)
        message.SetBounds(10, 10, 280, 80)
        message.TextAlign = ContentAlignment.MiddleCenter
        Controls.Add(message)
        Dim i As Integer
        For i = 0 To tlacitka.Length - 1
            Dim tlacitko As New Button
            ' A button with a DialogResult closes the modal form with that result when it is
            ' clicked.
            tlacitko.DialogResult = tlacitka(i)
            ' The tests find buttons by these texts: Yes gives "Ano", No gives "Ne", and any other
            ' result gives "OK".
            tlacitko.Text = If(tlacitka(i) = DialogResult.Yes, "Ano", If(tlacitka(i) = DialogResult.No, "Ne", "OK"))
            ' Each button takes a 90-pixel slot, 80 wide with a 10-pixel gap, and the row starts
            ' at 150 - 45n. One button sits at x 105, and two buttons sit at x 60 and 150.
            tlacitko.SetBounds(150 - 45 * tlacitka.Length + 90 * i, 96, 80, 25)
            Controls.Add(tlacitko)
        Next
    End Sub
End Class

Public Class FSplashErr
    Inherits FSplash
    Public Sub New()
        MyBase.New("Chyba", DialogResult.OK)
    End Sub
End Class

Public Class FSplashOK
    Inherits FSplash
    Public Sub New()
        MyBase.New("Informace", DialogResult.OK)
    End Sub
End Class

Public Class FSplashYesNo
    Inherits FSplash
    Public Sub New()
        MyBase.New("Dotaz", DialogResult.Yes, DialogResult.No)
    End Sub
End Class

' Asks whether the lesson's tasks are to be started again.
Public Class FResetLekce
    Inherits FSplash
    Public Sub New()
        MyBase.New("Lekce", DialogResult.Yes, DialogResult.No)
        ' Only this subclass fills message itself; the other three leave the label empty.
        message.Text = "Chcete začít úkoly lekce znovu?"
    End Sub
End Class
