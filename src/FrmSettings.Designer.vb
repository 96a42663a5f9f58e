<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSettings
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmSettings))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.MnuBack = New System.Windows.Forms.MenuItem()
        Me.PanelHeader = New System.Windows.Forms.Panel()
        Me.PanelSearchTxtBox = New System.Windows.Forms.Panel()
        Me.senseTextToFind = New StedySoft.SenseSDK.SenseTextboxControl()
        Me.senseHeaderCtrl = New StedySoft.SenseSDK.SenseHeaderControl()
        Me.senseListCtrl = New StedySoft.SenseSDK.SenseListControl()
        Me.PanelHeader.SuspendLayout()
        Me.PanelSearchTxtBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.MnuBack)
        '
        'MnuBack
        '
        resources.ApplyResources(Me.MnuBack, "MnuBack")
        '
        'PanelHeader
        '
        resources.ApplyResources(Me.PanelHeader, "PanelHeader")
        Me.PanelHeader.Controls.Add(Me.PanelSearchTxtBox)
        Me.PanelHeader.Controls.Add(Me.senseHeaderCtrl)
        Me.PanelHeader.Name = "PanelHeader"
        '
        'PanelSearchTxtBox
        '
        resources.ApplyResources(Me.PanelSearchTxtBox, "PanelSearchTxtBox")
        Me.PanelSearchTxtBox.Controls.Add(Me.senseTextToFind)
        Me.PanelSearchTxtBox.Name = "PanelSearchTxtBox"
        '
        'senseTextToFind
        '
        Me.senseTextToFind.AcceptsReturn = False
        Me.senseTextToFind.AcceptsTab = False
        resources.ApplyResources(Me.senseTextToFind, "senseTextToFind")
        Me.senseTextToFind.HideSelection = True
        Me.senseTextToFind.MaxLength = 32767
        Me.senseTextToFind.Multiline = False
        Me.senseTextToFind.Name = "senseTextToFind"
        Me.senseTextToFind.PasswordChar = Global.Microsoft.VisualBasic.ChrW(0)
        Me.senseTextToFind.ReadOnly = False
        Me.senseTextToFind.ScrollBars = System.Windows.Forms.ScrollBars.None
        Me.senseTextToFind.TextAlign = System.Windows.Forms.HorizontalAlignment.Left
        Me.senseTextToFind.WordWrap = False
        '
        'senseHeaderCtrl
        '
        resources.ApplyResources(Me.senseHeaderCtrl, "senseHeaderCtrl")
        Me.senseHeaderCtrl.Name = "senseHeaderCtrl"
        '
        'senseListCtrl
        '
        resources.ApplyResources(Me.senseListCtrl, "senseListCtrl")
        Me.senseListCtrl.FocusedItem = Nothing
        Me.senseListCtrl.IsSecondaryScrollType = False
        Me.senseListCtrl.MinimumMovement = 15
        Me.senseListCtrl.Name = "senseListCtrl"
        Me.senseListCtrl.ShowScrollIndicator = True
        Me.senseListCtrl.Springback = 0.35!
        Me.senseListCtrl.ThreadSleep = 100
        Me.senseListCtrl.TopIndex = 0
        Me.senseListCtrl.Velocity = 0.9!
        '
        'FrmSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.senseListCtrl)
        Me.Controls.Add(Me.PanelHeader)
        Me.Menu = Me.MainMenu1
        Me.Name = "FrmSettings"
        Me.PanelHeader.ResumeLayout(False)
        Me.PanelSearchTxtBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents PanelHeader As System.Windows.Forms.Panel
    Friend WithEvents PanelSearchTxtBox As System.Windows.Forms.Panel
    Private WithEvents senseTextToFind As StedySoft.SenseSDK.SenseTextboxControl
    Private WithEvents senseHeaderCtrl As StedySoft.SenseSDK.SenseHeaderControl
    Private WithEvents senseListCtrl As StedySoft.SenseSDK.SenseListControl
    Friend WithEvents MnuBack As System.Windows.Forms.MenuItem
End Class
