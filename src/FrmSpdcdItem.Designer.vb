<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSpdcdItem
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSpdcdItem))
        Me.senseButtonOk = New StedySoft.SenseSDK.SenseButtonControl
        Me.SenseButtonCancel = New StedySoft.SenseSDK.SenseButtonControl
        Me.SenseRadioControl3 = New StedySoft.SenseSDK.SenseRadioControl
        Me.senseRadioControl2 = New StedySoft.SenseSDK.SenseRadioControl
        Me.senseRadioControl1 = New StedySoft.SenseSDK.SenseRadioControl
        Me.PictureBoxImgItm = New System.Windows.Forms.PictureBox
        Me.SenseTextboxPrix = New StedySoft.SenseSDK.SenseTextboxControl
        Me.SenseTextboxQte = New StedySoft.SenseSDK.SenseTextboxControl
        Me.senseCheckboxRecurent = New StedySoft.SenseSDK.SenseCheckboxControl
        Me.senseComboRayons = New StedySoft.SenseSDK.SenseComboControl
        Me.SenseTextboxUnite = New StedySoft.SenseSDK.SenseTextboxControl
        Me.senseTextboxObject = New StedySoft.SenseSDK.SenseTextboxControl
        Me.LabelBmpFilename = New System.Windows.Forms.Label
        Me.lblBaseQty = New System.Windows.Forms.Label
        Me.lblUnit = New System.Windows.Forms.Label
        Me.lblPrice = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.SuspendLayout()
        '
        'senseButtonOk
        '
        Me.senseButtonOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.senseButtonOk.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        resources.ApplyResources(Me.senseButtonOk, "senseButtonOk")
        Me.senseButtonOk.Name = "senseButtonOk"
        '
        'SenseButtonCancel
        '
        Me.SenseButtonCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SenseButtonCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        resources.ApplyResources(Me.SenseButtonCancel, "SenseButtonCancel")
        Me.SenseButtonCancel.Name = "SenseButtonCancel"
        '
        'SenseRadioControl3
        '
        Me.SenseRadioControl3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SenseRadioControl3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SenseRadioControl3.GroupName = "g1"
        resources.ApplyResources(Me.SenseRadioControl3, "SenseRadioControl3")
        Me.SenseRadioControl3.Name = "SenseRadioControl3"
        Me.SenseRadioControl3.Status = StedySoft.SenseSDK.ItemStatus.Unchecked
        '
        'senseRadioControl2
        '
        Me.senseRadioControl2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.senseRadioControl2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.senseRadioControl2.GroupName = "g1"
        resources.ApplyResources(Me.senseRadioControl2, "senseRadioControl2")
        Me.senseRadioControl2.Name = "senseRadioControl2"
        Me.senseRadioControl2.Status = StedySoft.SenseSDK.ItemStatus.Unchecked
        '
        'senseRadioControl1
        '
        Me.senseRadioControl1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.senseRadioControl1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.senseRadioControl1.GroupName = "g1"
        resources.ApplyResources(Me.senseRadioControl1, "senseRadioControl1")
        Me.senseRadioControl1.Name = "senseRadioControl1"
        Me.senseRadioControl1.Status = StedySoft.SenseSDK.ItemStatus.Checked
        '
        'PictureBoxImgItm
        '
        resources.ApplyResources(Me.PictureBoxImgItm, "PictureBoxImgItm")
        Me.PictureBoxImgItm.Name = "PictureBoxImgItm"
        '
        'SenseTextboxPrix
        '
        Me.SenseTextboxPrix.AcceptsReturn = False
        Me.SenseTextboxPrix.AcceptsTab = False
        Me.SenseTextboxPrix.HideSelection = True
        resources.ApplyResources(Me.SenseTextboxPrix, "SenseTextboxPrix")
        Me.SenseTextboxPrix.MaxLength = 32767
        Me.SenseTextboxPrix.Multiline = False
        Me.SenseTextboxPrix.Name = "SenseTextboxPrix"
        Me.SenseTextboxPrix.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.SenseTextboxPrix.ReadOnly = False
        Me.SenseTextboxPrix.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.SenseTextboxPrix.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.SenseTextboxPrix.WordWrap = False
        '
        'SenseTextboxQte
        '
        Me.SenseTextboxQte.AcceptsReturn = False
        Me.SenseTextboxQte.AcceptsTab = False
        Me.SenseTextboxQte.HideSelection = True
        resources.ApplyResources(Me.SenseTextboxQte, "SenseTextboxQte")
        Me.SenseTextboxQte.MaxLength = 32767
        Me.SenseTextboxQte.Multiline = False
        Me.SenseTextboxQte.Name = "SenseTextboxQte"
        Me.SenseTextboxQte.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.SenseTextboxQte.ReadOnly = False
        Me.SenseTextboxQte.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.SenseTextboxQte.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.SenseTextboxQte.WordWrap = False
        '
        'senseCheckboxRecurent
        '
        Me.senseCheckboxRecurent.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.senseCheckboxRecurent.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        resources.ApplyResources(Me.senseCheckboxRecurent, "senseCheckboxRecurent")
        Me.senseCheckboxRecurent.Name = "senseCheckboxRecurent"
        Me.senseCheckboxRecurent.Status = StedySoft.SenseSDK.ItemStatus.Checked
        '
        'senseComboRayons
        '
        Me.senseComboRayons.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.senseComboRayons.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        resources.ApplyResources(Me.senseComboRayons, "senseComboRayons")
        Me.senseComboRayons.MaxDropdowns = 4
        Me.senseComboRayons.Name = "senseComboRayons"
        '
        'SenseTextboxUnite
        '
        Me.SenseTextboxUnite.AcceptsReturn = False
        Me.SenseTextboxUnite.AcceptsTab = False
        Me.SenseTextboxUnite.HideSelection = True
        resources.ApplyResources(Me.SenseTextboxUnite, "SenseTextboxUnite")
        Me.SenseTextboxUnite.MaxLength = 32767
        Me.SenseTextboxUnite.Multiline = False
        Me.SenseTextboxUnite.Name = "SenseTextboxUnite"
        Me.SenseTextboxUnite.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.SenseTextboxUnite.ReadOnly = False
        Me.SenseTextboxUnite.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.SenseTextboxUnite.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.SenseTextboxUnite.WordWrap = False
        '
        'senseTextboxObject
        '
        Me.senseTextboxObject.AcceptsReturn = False
        Me.senseTextboxObject.AcceptsTab = False
        Me.senseTextboxObject.HideSelection = True
        resources.ApplyResources(Me.senseTextboxObject, "senseTextboxObject")
        Me.senseTextboxObject.MaxLength = 32767
        Me.senseTextboxObject.Multiline = False
        Me.senseTextboxObject.Name = "senseTextboxObject"
        Me.senseTextboxObject.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.senseTextboxObject.ReadOnly = False
        Me.senseTextboxObject.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.senseTextboxObject.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.senseTextboxObject.WordWrap = False
        '
        'LabelBmpFilename
        '
        resources.ApplyResources(Me.LabelBmpFilename, "LabelBmpFilename")
        Me.LabelBmpFilename.Name = "LabelBmpFilename"
        '
        'lblBaseQty
        '
        resources.ApplyResources(Me.lblBaseQty, "lblBaseQty")
        Me.lblBaseQty.Name = "lblBaseQty"
        '
        'lblUnit
        '
        resources.ApplyResources(Me.lblUnit, "lblUnit")
        Me.lblUnit.Name = "lblUnit"
        '
        'lblPrice
        '
        resources.ApplyResources(Me.lblPrice, "lblPrice")
        Me.lblPrice.Name = "lblPrice"
        '
        'FrmSpdcdItem
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        resources.ApplyResources(Me, "$this")
        Me.ControlBox = False
        Me.Controls.Add(Me.lblPrice)
        Me.Controls.Add(Me.lblUnit)
        Me.Controls.Add(Me.lblBaseQty)
        Me.Controls.Add(Me.LabelBmpFilename)
        Me.Controls.Add(Me.senseTextboxObject)
        Me.Controls.Add(Me.SenseTextboxPrix)
        Me.Controls.Add(Me.SenseTextboxQte)
        Me.Controls.Add(Me.senseCheckboxRecurent)
        Me.Controls.Add(Me.senseComboRayons)
        Me.Controls.Add(Me.SenseTextboxUnite)
        Me.Controls.Add(Me.SenseRadioControl3)
        Me.Controls.Add(Me.senseRadioControl2)
        Me.Controls.Add(Me.senseRadioControl1)
        Me.Controls.Add(Me.PictureBoxImgItm)
        Me.Controls.Add(Me.SenseButtonCancel)
        Me.Controls.Add(Me.senseButtonOk)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Name = "FrmSpdcdItem"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents senseButtonOk As StedySoft.SenseSDK.SenseButtonControl
    Private WithEvents SenseButtonCancel As StedySoft.SenseSDK.SenseButtonControl
    Private WithEvents SenseRadioControl3 As StedySoft.SenseSDK.SenseRadioControl
    Private WithEvents senseRadioControl2 As StedySoft.SenseSDK.SenseRadioControl
    Private WithEvents senseRadioControl1 As StedySoft.SenseSDK.SenseRadioControl
    Friend WithEvents PictureBoxImgItm As System.Windows.Forms.PictureBox
    Private WithEvents SenseTextboxPrix As StedySoft.SenseSDK.SenseTextboxControl
    Private WithEvents SenseTextboxQte As StedySoft.SenseSDK.SenseTextboxControl
    Private WithEvents senseCheckboxRecurent As StedySoft.SenseSDK.SenseCheckboxControl
    Private WithEvents senseComboRayons As StedySoft.SenseSDK.SenseComboControl
    Private WithEvents SenseTextboxUnite As StedySoft.SenseSDK.SenseTextboxControl
    Private WithEvents senseTextboxObject As StedySoft.SenseSDK.SenseTextboxControl
    Friend WithEvents LabelBmpFilename As System.Windows.Forms.Label
    Friend WithEvents lblBaseQty As System.Windows.Forms.Label
    Friend WithEvents lblUnit As System.Windows.Forms.Label
    Friend WithEvents lblPrice As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
End Class
