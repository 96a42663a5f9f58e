<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmInputBox
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang der Basisklasse und führt eigene 
    'Bereinigungen durch.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Erforderlich für den Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form Designer erforderlich
    'Das Bearbeiten ist nur mit dem Windows Form Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmInputBox))
        Me.LabelMessage = New System.Windows.Forms.Label
        Me.SenseButtonOk = New StedySoft.SenseSDK.SenseButtonControl
        Me.senseButtonCancel = New StedySoft.SenseSDK.SenseButtonControl
        Me.TextBoxInput = New StedySoft.SenseSDK.SenseTextboxControl
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel(Me.components)
        Me.LblTitle = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LabelMessage
        '
        resources.ApplyResources(Me.LabelMessage, "LabelMessage")
        Me.LabelMessage.Name = "LabelMessage"
        '
        'SenseButtonOk
        '
        resources.ApplyResources(Me.SenseButtonOk, "SenseButtonOk")
        Me.SenseButtonOk.Name = "SenseButtonOk"
        '
        'senseButtonCancel
        '
        resources.ApplyResources(Me.senseButtonCancel, "senseButtonCancel")
        Me.senseButtonCancel.Name = "senseButtonCancel"
        '
        'TextBoxInput
        '
        Me.TextBoxInput.AcceptsReturn = False
        Me.TextBoxInput.AcceptsTab = False
        Me.TextBoxInput.HideSelection = True
        resources.ApplyResources(Me.TextBoxInput, "TextBoxInput")
        Me.TextBoxInput.MaxLength = 32767
        Me.TextBoxInput.Multiline = False
        Me.TextBoxInput.Name = "TextBoxInput"
        Me.TextBoxInput.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.TextBoxInput.ReadOnly = False
        Me.TextBoxInput.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.TextBoxInput.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.TextBoxInput.WordWrap = False
        '
        'LblTitle
        '
        Me.LblTitle.BackColor = System.Drawing.Color.RoyalBlue
        resources.ApplyResources(Me.LblTitle, "LblTitle")
        Me.LblTitle.ForeColor = System.Drawing.Color.White
        Me.LblTitle.Name = "LblTitle"
        '
        'FrmInputBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        resources.ApplyResources(Me, "$this")
        Me.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.ControlBox = False
        Me.Controls.Add(Me.LblTitle)
        Me.Controls.Add(Me.LabelMessage)
        Me.Controls.Add(Me.SenseButtonOk)
        Me.Controls.Add(Me.senseButtonCancel)
        Me.Controls.Add(Me.TextBoxInput)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FrmInputBox"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LabelMessage As System.Windows.Forms.Label
    Friend WithEvents SenseButtonOk As StedySoft.SenseSDK.SenseButtonControl
    Friend WithEvents senseButtonCancel As StedySoft.SenseSDK.SenseButtonControl
    Friend WithEvents TextBoxInput As StedySoft.SenseSDK.SenseTextboxControl
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Public WithEvents LblTitle As System.Windows.Forms.Label
End Class
