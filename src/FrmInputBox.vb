' A dialog that opens centred on the default window size and asks for text. OK and Cancel set
' DialogResult and only hide the form. Focusing the text box turns on the soft input panel, and
' the form then moves up to sit just above it.
Imports Microsoft.WindowsCE.Forms
Imports StedySoft.SenseSDK
Partial Public Class FrmInputBox

    Private Sub SenseButtonOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SenseButtonOk.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub senseButtonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles senseButtonCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Public Sub New()
        InitializeComponent()
        ' Centres the form on MdlStart.DefaultwindowSize. For example, a height of 320 and a form
        ' height of 100 give a Top of 110.
        Me.Top = MdlStart.DefaultwindowSize.Height / 2.0 - Me.Height / 2.0
        Me.Left = MdlStart.DefaultwindowSize.Width / 2.0 - Me.Width / 2.0

    End Sub

    Private Sub InputPanel1_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InputPanel1.EnabledChanged
        If InputPanel1.Enabled Then
            ' Puts the form's bottom edge on the panel's top so the keyboard does not cover the
            ' form.
            Me.Top = InputPanel1.Bounds.Top - Me.Height
        End If
    End Sub

    Private Sub TextBoxInput_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBoxInput.GotFocus
        InputPanel1.Enabled = True
    End Sub
End Class
