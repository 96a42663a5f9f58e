' A floating marker for dragging one item to a new place in a SenseListControl. InitMoving(True)
' lays the marker over MdlStart.CurrentSelectedItem, copies that item's texts into the labels and
' keeps the item under the marker in Tag. Mouse moves snap the marker to whichever list item lies
' under the pointer and update Tag. Mouse up passes the selected item and the Tag item to
' SenseTools.ItemMove, hides the marker and raises MovedItemSelected with the result.
' senseListCtrl and PanelHeader must be set before a drag, because every position is computed from
' them.
Imports StedySoft.SenseSDK

Partial Public Class ctlMovingItem

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Raised on mouse up, after the marker is hidden, with the item that SenseTools.ItemMove
    ''' returned.
    ''' </summary>
    Public Event MovedItemSelected(ByVal item As SenseListControl.ISenseListItem)

    Private pPrimaryText As String
    Public Property PrimaryText() As String
        Get
            Return pPrimaryText
        End Get
        Set(ByVal Value As String)
            pPrimaryText = Value
            ' The label changes here too. GetItemText writes the labels directly and leaves
            ' pPrimaryText as it was.
            Me.Label1.Text = Value

        End Set
    End Property

    Private pSecondaryText As String
    Public Property SecondaryText() As String
        Get
            Return pSecondaryText
        End Get
        Set(ByVal Value As String)
            pSecondaryText = Value
            Me.Label2.Text = Value
        End Set
    End Property
    Private psenseListCtrl As StedySoft.SenseSDK.SenseListControl
    Public Property senseListCtrl() As StedySoft.SenseSDK.SenseListControl
        Get
            Return psenseListCtrl
        End Get
        Set(ByVal Value As StedySoft.SenseSDK.SenseListControl)
            psenseListCtrl = Value
        End Set
    End Property
    Private pPanelHeader As Panel
    Public Property PanelHeader() As Panel
        Get
            Return pPanelHeader
        End Get
        Set(ByVal Value As Panel)
            pPanelHeader = Value
        End Set
    End Property
    ' OldY is reset to -1 by InitMoving, so -1 marks the first move of each drag.
    Private OldY As Int16 = -1
    ''' <summary>
    ''' Handles moves over the control and over both picture boxes, so the drag works wherever it
    ''' was grabbed.
    ''' </summary>
    Private Sub ctlMovingItem_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox1.MouseMove, Me.MouseMove, PictureBox2.MouseMove
        Dim PointClick As New Point(e.X, e.Y)
        Dim PointItem As Point
        Dim PointPanel As Point
        PointItem = Me.PointToScreen(PointClick)
        ' Moves the screen point up by one item height. For example, a screen Y of 250 with an
        ' item height of 40 gives 210.
        PointItem.Y = PointItem.Y - MdlStart.CurrentSelectedItem.Height
        ' On the first move of a drag this only records Y. Y then equals OldY, so the method exits
        ' without moving the marker.
        If OldY = -1 Then OldY = PointItem.Y
        PointPanel = SenseTools.ItemLocation(MdlStart.CurrentSelectedItem, senseListCtrl, PanelHeader)
        Dim FirstItemIndex As Int16 = 0
        Dim LastItemIndex As Int16 = 0
        Dim StepItem As Int16 = 0
        ' Direction comes from the last Y, and the scan starts at the item under the marker (Tag),
        ' walking toward the end or the start.
        If PointItem.Y > OldY Then 'Wir gehen nach unten 
            FirstItemIndex = CType(Me.Tag, SenseListControl.ISenseListItem).Index
            LastItemIndex = senseListCtrl.Count - 1
            StepItem = 1
        ElseIf PointItem.Y < OldY Then 'Wir gehen nach oben
            FirstItemIndex = CType(Me.Tag, SenseListControl.ISenseListItem).Index
            LastItemIndex = 0
            StepItem = -1

        Else 'Der Punkt ist identisch
            Exit Sub
        End If
        Dim ctr As Int16
        ' Example: Tag is at index 3 and the pointer moves down, so items 3, 4 and onward are
        ' checked. The first item whose height strictly contains Y wins. A Y exactly on a boundary
        ' matches no item, and the marker stays where it is.
        For ctr = FirstItemIndex To LastItemIndex Step StepItem
            Dim pnt As Point
            pnt = SenseTools.ItemLocation(senseListCtrl.Item(ctr), senseListCtrl, PanelHeader)
            If PointItem.Y > pnt.Y And PointItem.Y < (pnt.Y + senseListCtrl.Item(ctr).ClientRectangle.Height) Then
                Me.Location = pnt
                Me.Tag = senseListCtrl.Item(ctr)
                Exit For
            End If
        Next
        ' Stored even when no item matched, so the next direction is measured from the latest
        ' pointer position.
        OldY = PointItem.Y

    End Sub

    Private Sub ctlMovingItem_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox2.MouseUp, Me.MouseUp, PictureBox1.MouseUp
        Dim movedItem As SenseListControl.ISenseListItem = MdlStart.CurrentSelectedItem
        movedItem = SenseTools.ItemMove(movedItem, CType(Me.Tag, SenseListControl.ISenseListItem), senseListCtrl)
        InitMoving(False)
        RaiseEvent MovedItemSelected(movedItem)

    End Sub

    ''' <summary>
    ''' MouseUp also calls this with False to hide the marker. OldY is reset in both cases, so every
    ''' drag starts fresh.
    ''' </summary>
    Public Sub InitMoving(ByVal Start As Boolean)
        OldY = -1
        If Start Then
            ' On an empty list nothing is shown.
            If senseListCtrl.Count = 0 Then Exit Sub
            If MdlStart.CurrentSelectedItem Is Nothing Then
                MdlStart.CurrentSelectedItem = senseListCtrl.Item(0)
            End If
            Me.Show()
            With Me
                Me.GetItemText()
                .Visible = True
                .Height = MdlStart.CurrentSelectedItem.Height
                ' Slightly narrower than the item. For example, a width of 240 gives 237.6, which
                ' becomes 238 when stored as an integer.
                .Width = MdlStart.CurrentSelectedItem.Width * 0.99
                .Tag = MdlStart.CurrentSelectedItem
                .Show()
                Me.BringToFront()
                Dim pnt As Point = SenseTools.ItemLocation(MdlStart.CurrentSelectedItem, Me.senseListCtrl, PanelHeader)
                .Top = pnt.Y
                .Left = pnt.X
            End With
        Else
            Me.Hide()
        End If

    End Sub

    Private Sub GetItemText()
        With Me
            ' Exact type match: a subclass of either type matches no branch, and the labels keep
            ' their old text.
            If MdlStart.CurrentSelectedItem.GetType Is GetType(SensePanelCheckboxItem) Then

                Dim sItem As SensePanelCheckboxItem = MdlStart.CurrentSelectedItem

                .Label1.Text = sItem.PrimaryText
                ' For checkbox items the second line is built from the item's Tag through
                ' GetSecondaryText.
                .Label2.Text = SenseTools.GetSecondaryText(MdlStart.CurrentSelectedItem.Tag, SenseTools.Spdcd_Type_Liste.Perfomced_Action)
            ElseIf MdlStart.CurrentSelectedItem.GetType Is GetType(SensePanelMoreItem) Then

                Dim sItem As SensePanelMoreItem = MdlStart.CurrentSelectedItem

                .Label1.Text = sItem.PrimaryText
                .Label2.Text = sItem.SecondaryText

            End If
        End With

    End Sub
End Class
