<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlFileSelect
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlFileSelect))
        Me.PanelHeader = New System.Windows.Forms.Panel
        Me.senseHeaderCtrl = New StedySoft.SenseSDK.SenseHeaderControl
        Me.PanelListAndButton = New System.Windows.Forms.Panel
        Me.senseFileList = New StedySoft.SenseSDK.SenseListControl
        Me.PanelButton = New System.Windows.Forms.Panel
        Me.senseButtonCancel = New StedySoft.SenseSDK.SenseButtonControl
        Me.ListViewFileList = New System.Windows.Forms.ListView
        Me.PanelHeader.SuspendLayout()
        Me.PanelListAndButton.SuspendLayout()
        Me.PanelButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelHeader
        '
        Me.PanelHeader.Controls.Add(Me.senseHeaderCtrl)
        resources.ApplyResources(Me.PanelHeader, "PanelHeader")
        Me.PanelHeader.Name = "PanelHeader"
        '
        'senseHeaderCtrl
        '
        resources.ApplyResources(Me.senseHeaderCtrl, "senseHeaderCtrl")
        Me.senseHeaderCtrl.Name = "senseHeaderCtrl"
        '
        'PanelListAndButton
        '
        Me.PanelListAndButton.Controls.Add(Me.ListViewFileList)
        Me.PanelListAndButton.Controls.Add(Me.senseFileList)
        Me.PanelListAndButton.Controls.Add(Me.PanelButton)
        resources.ApplyResources(Me.PanelListAndButton, "PanelListAndButton")
        Me.PanelListAndButton.Name = "PanelListAndButton"
        '
        'senseFileList
        '
        Me.senseFileList.FocusedItem = Nothing
        Me.senseFileList.IsSecondaryScrollType = False
        resources.ApplyResources(Me.senseFileList, "senseFileList")
        Me.senseFileList.MinimumMovement = 15
        Me.senseFileList.Name = "senseFileList"
        Me.senseFileList.ShowScrollIndicator = True
        Me.senseFileList.Springback = 0.35!
        Me.senseFileList.ThreadSleep = 100
        Me.senseFileList.TopIndex = 0
        Me.senseFileList.Velocity = 0.9!
        '
        'PanelButton
        '
        Me.PanelButton.Controls.Add(Me.senseButtonCancel)
        resources.ApplyResources(Me.PanelButton, "PanelButton")
        Me.PanelButton.Name = "PanelButton"
        '
        'senseButtonCancel
        '
        resources.ApplyResources(Me.senseButtonCancel, "senseButtonCancel")
        Me.senseButtonCancel.Name = "senseButtonCancel"
        '
        'ListViewFileList
        '
        resources.ApplyResources(Me.ListViewFileList, "ListViewFileList")
        Me.ListViewFileList.Name = "ListViewFileList"
        '
        'ctlFileSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.PanelListAndButton)
        Me.Controls.Add(Me.PanelHeader)
        Me.Name = "ctlFileSelect"
        resources.ApplyResources(Me, "$this")
        Me.PanelHeader.ResumeLayout(False)
        Me.PanelListAndButton.ResumeLayout(False)
        Me.PanelButton.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelHeader As System.Windows.Forms.Panel
    Friend WithEvents PanelListAndButton As System.Windows.Forms.Panel
    Friend WithEvents PanelButton As System.Windows.Forms.Panel
    Private WithEvents senseButtonCancel As StedySoft.SenseSDK.SenseButtonControl
    Private WithEvents senseHeaderCtrl As StedySoft.SenseSDK.SenseHeaderControl
    Private WithEvents senseFileList As StedySoft.SenseSDK.SenseListControl
    Friend WithEvents ListViewFileList As System.Windows.Forms.ListView

End Class
