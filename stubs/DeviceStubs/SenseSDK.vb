' Stand-in for the StedySoft SenseSDK touch controls of Windows Mobile: small working Windows Forms
' versions of the enums, style settings, dialogs and simple controls IxraZo calls.
Imports System.Drawing
Imports System.Windows.Forms

Namespace StedySoft.SenseSDK

    ' Several names share a value: 0 is "not ticked", 1 is "ticked", whatever name a caller uses.
    Public Enum ItemStatus
        Off = 0
        Unchecked = 0
        [On] = 1
        Checked = 1
        Opened = 1
        TO_BUY = 1
    End Enum

    Public Enum SenseMessageBoxButtons
        OK
        OKCancel
        YesNo
        YesNoCancel
    End Enum

    ' Title bar: Text in white bold on SenseColors.Header, read at paint time.
    Public Class SenseHeaderControl
        Inherits Control

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.Clear(DrawingCE.SenseColors.Header)
            Dim size As Single = If(DrawingCE.SenseFontSizes.Header > 0, DrawingCE.SenseFontSizes.Header, Font.Size)
            Using f As New Font(Font.FontFamily, size, FontStyle.Bold),
                  sf As New StringFormat With {.LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
                e.Graphics.DrawString(Text, f, Brushes.White, New RectangleF(4, 0, Width - 8, Height), sf)
            End Using
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub
    End Class

    Public Class SenseTextboxControl
        Inherits TextBox
    End Class

    Public Class SenseButtonControl
        Inherits Button
    End Class

    ' Shared painting of the round (radio) and square (checkbox) boxes followed by Text.
    Public MustInherit Class SenseBoxControl
        Inherits Control

        Protected _status As ItemStatus
        Private ReadOnly _round As Boolean

        Protected Sub New(ByVal round As Boolean)
            _round = round
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or
                     ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(BackColor)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim box As New Rectangle(2, (Height - 14) \ 2, 14, 14)
            If _round Then
                g.FillEllipse(Brushes.White, box)
                g.DrawEllipse(Pens.Gray, box)
                If _status = ItemStatus.Checked Then g.FillEllipse(Brushes.Black, Rectangle.Inflate(box, -4, -4))
            Else
                g.FillRectangle(Brushes.White, box)
                g.DrawRectangle(Pens.Gray, box)
                If _status = ItemStatus.Checked Then
                    Using p As New Pen(Color.Black, 2)
                        g.DrawLines(p, {New Point(box.X + 3, box.Y + 7), New Point(box.X + 6, box.Y + 10), New Point(box.X + 11, box.Y + 3)})
                    End Using
                End If
            End If
            Using b As New SolidBrush(ForeColor), sf As New StringFormat With {.LineAlignment = StringAlignment.Center}
                g.DrawString(Text, Font, b, New RectangleF(22, 0, Width - 22, Height), sf)
            End Using
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Invalidate()
        End Sub
    End Class

    ' Radio button: a click checks it (every time) and unchecks the others of its GroupName in the same Parent.
    Public Class SenseRadioControl
        Inherits SenseBoxControl

        Public Event OnStatusChanged(ByVal sender As Object, ByVal status As ItemStatus)

        Public Property GroupName As String = ""

        Public Sub New()
            MyBase.New(True)
        End Sub

        ' Set from code: no event.
        Public Property Status As ItemStatus
            Get
                Return _status
            End Get
            Set(ByVal value As ItemStatus)
                _status = value
                If value = ItemStatus.Checked Then UncheckOthers(False)
                Invalidate()
            End Set
        End Property

        Private Sub UncheckOthers(ByVal raise As Boolean)
            If Parent Is Nothing Then Return
            For Each c As Control In Parent.Controls
                Dim r As SenseRadioControl = TryCast(c, SenseRadioControl)
                If r IsNot Nothing AndAlso r IsNot Me AndAlso r.GroupName = GroupName AndAlso r._status = ItemStatus.Checked Then
                    r._status = ItemStatus.Unchecked
                    r.Invalidate()
                    If raise Then r.RaiseStatusChanged()
                End If
            Next
        End Sub

        Private Sub RaiseStatusChanged()
            RaiseEvent OnStatusChanged(Me, _status)
        End Sub

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            UncheckOthers(True)
            _status = ItemStatus.Checked
            Invalidate()
            RaiseStatusChanged()
        End Sub
    End Class

    ' Check box: a click toggles Checked / Unchecked.
    Public Class SenseCheckboxControl
        Inherits SenseBoxControl

        Public Sub New()
            MyBase.New(False)
        End Sub

        Public Property Status As ItemStatus
            Get
                Return _status
            End Get
            Set(ByVal value As ItemStatus)
                _status = value
                Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            Status = If(_status = ItemStatus.Checked, ItemStatus.Unchecked, ItemStatus.Checked)
        End Sub
    End Class

    Public Class SenseComboControl
        Inherits ComboBox

        Public Class Item
            Public Property Text As String
            Public Property Tag As Object

            Public Overrides Function ToString() As String
                Return Text
            End Function
        End Class

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
        End Sub

        Public Property MaxDropdowns As Integer
            Get
                Return MaxDropDownItems
            End Get
            Set(ByVal value As Integer)
                MaxDropDownItems = Math.Max(1, value)
            End Set
        End Property
    End Class

End Namespace

Namespace StedySoft.SenseSDK.DrawingCE

    ' Shared style settings; the controls read them each time they paint.
    Public Class SenseColors
        Public Shared Header As Color = Color.Black
        Public Shared List_Background As Color = Color.White
        Public Shared Divider As Color = Color.White
        Public Shared HighLight As Color = Color.DarkMagenta
        Public Shared List_Scroll_Indicator As Color = Color.Gray
    End Class

    Public Class SenseFontSizes
        Public Shared Header As Single = 9
        Public Shared Divider As Single = 10
        Public Shared Panel_Large As Single = 10
    End Class

    Public Class SenseFontNames
        Public Shared Divider As String = "Tahoma"
        Public Shared Panel_Large As String = "Tahoma"
    End Class

    Public Class Resolution
        ''' <summary>
        ''' Always False in this stub, whatever the screen, so callers always take their non-VGA
        ''' path; the library reports whether the device screen is VGA.
        ''' </summary>
        Public Shared ReadOnly ScreenIsVGA As Boolean = False
    End Class

End Namespace

Namespace StedySoft.SenseSDK.DrawingCE.SenseAPIs

    ' Modal message box. Its buttons have the exact texts "OK", "Cancel", "Yes", "No".
    Public Class SenseMessageBox
        Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As SenseMessageBoxButtons) As DialogResult
            Dim texts As String() = {"OK"}
            Dim results As DialogResult() = {DialogResult.OK}
            Select Case buttons
                Case SenseMessageBoxButtons.OKCancel
                    texts = {"OK", "Cancel"} : results = {DialogResult.OK, DialogResult.Cancel}
                Case SenseMessageBoxButtons.YesNo
                    texts = {"Yes", "No"} : results = {DialogResult.Yes, DialogResult.No}
                Case SenseMessageBoxButtons.YesNoCancel
                    texts = {"Yes", "No", "Cancel"} : results = {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
            End Select
            Using f As Form = DialogForm.Make(caption, text, 300, 150)
                For i As Integer = 0 To texts.Length - 1
                    DialogForm.AddButton(f, texts(i), results(i), f.ClientSize.Width - (texts.Length - i) * 81 - 6)
                Next
                f.AcceptButton = CType(f.Controls(1), IButtonControl)
                f.CancelButton = CType(f.Controls(f.Controls.Count - 1), IButtonControl)
                Return f.ShowDialog()
            End Using
        End Function
    End Class

    ' Modal number editor: on OK, value takes the edited number.
    Public Class SenseNumericBox
        Public Shared Function Show(ByVal caption As String, ByRef value As Integer) As DialogResult
            Using f As Form = DialogForm.Make(caption, caption, 240, 130)
                f.Controls(0).Height = 22
                Dim nud As New NumericUpDown With {.Minimum = 0, .Maximum = 100000, .Location = New Point(12, 36), .Width = f.ClientSize.Width - 24}
                nud.Value = Math.Min(Math.Max(value, 0), 100000)
                f.Controls.Add(nud)
                f.AcceptButton = DialogForm.AddButton(f, "OK", DialogResult.OK, f.ClientSize.Width - 168)
                f.CancelButton = DialogForm.AddButton(f, "Cancel", DialogResult.Cancel, f.ClientSize.Width - 87)
                Dim result As DialogResult = f.ShowDialog()
                If result = DialogResult.OK Then
                    Dim d As Decimal
                    If Not Decimal.TryParse(nud.Text, d) Then d = nud.Value
                    value = CInt(Math.Min(Math.Max(d, 0D), 100000D))
                End If
                Return result
            End Using
        End Function
    End Class

    Friend Class DialogForm
        Friend Shared Function Make(ByVal caption As String, ByVal text As String, ByVal w As Integer, ByVal h As Integer) As Form
            Dim f As New Form With {.Text = caption, .ClientSize = New Size(w, h), .FormBorderStyle = FormBorderStyle.FixedDialog,
                                    .StartPosition = FormStartPosition.CenterScreen, .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False}
            f.Controls.Add(New Label With {.Text = text, .Location = New Point(12, 10), .Size = New Size(w - 24, h - 56)})
            Return f
        End Function

        Friend Shared Function AddButton(ByVal f As Form, ByVal text As String, ByVal result As DialogResult, ByVal x As Integer) As Button
            Dim b As New Button With {.Text = text, .DialogResult = result, .Size = New Size(75, 26),
                                      .Location = New Point(x, f.ClientSize.Height - 36)}
            f.Controls.Add(b)
            Return b
        End Function
    End Class

End Namespace
