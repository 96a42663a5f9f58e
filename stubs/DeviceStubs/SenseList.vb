' Stand-in for the StedySoft SenseSDK touch list of Windows Mobile: a Windows Forms control that draws
' its items with GDI+, scrolls (scroll bar, wheel, drag) and opens "more" items one level down.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports StedySoft.SenseSDK.DrawingCE

Namespace StedySoft.SenseSDK

    Public Class SenseListControl
        Inherits Control

        Public Interface ISenseListItem
            Property Tag As Object
            Property Name As String
            ReadOnly Property Index As Integer
            ReadOnly Property Height As Integer
            ReadOnly Property Width As Integer
            ReadOnly Property ClientRectangle As Rectangle
            Property Children As List(Of ISenseListItem)
        End Interface

        Public Event OnBeforeShowItemChildren(ByVal Sender As ISenseListItem, ByRef Cancel As Boolean)
        Public Event OnShowItemChildren(ByVal Sender As ISenseListItem)
        Public Event OnHideItemChildren(ByVal Sender As ISenseListItem)

        ' Touch tuning values of the device list; kept only so the designer code can set them.
        Public Property IsSecondaryScrollType As Boolean
        ''' <summary>
        ''' Only MinimumMovement is read in this stub, as the drag threshold with a floor of 4
        ''' pixels; Velocity, Springback and ThreadSleep are ignored. A drag here moves the list
        ''' only while the pointer is down and stops on release, whereas the device list keeps
        ''' scrolling with momentum and springs back at the ends.
        ''' </summary>
        Public Property MinimumMovement As Integer = 15
        ''' <summary>
        ''' Not read in this stub: a standard Windows Forms scroll bar appears whenever the items
        ''' are taller than the view, whatever this value is, unlike the device list, which draws
        ''' its own scroll indicator and lets this property turn it off.
        ''' </summary>
        Public Property ShowScrollIndicator As Boolean = True
        Public Property Springback As Single = 0.35F
        Public Property ThreadSleep As Integer = 100
        ''' <summary>
        ''' Never read or updated in this stub, so setting it does not scroll the list and it does
        ''' not follow scrolling.
        ''' </summary>
        Public Property TopIndex As Integer
        Public Property Velocity As Single = 0.9F

        Private Class Level
            Public Item As ISenseListItem
            Public Items As List(Of ISenseListItem)
            Public Offset As Integer
        End Class

        Private _items As New List(Of ISenseListItem)
        Private ReadOnly _levels As New Stack(Of Level)
        Private _focused As ISenseListItem
        Private _offset As Integer
        Private _updating As Integer
        Private ReadOnly _bar As New VScrollBar With {.Visible = False}
        Private _barShown As Boolean
        Private _syncingBar As Boolean
        Private ReadOnly _hosted As New List(Of Control)
        Private ReadOnly _fonts As New Dictionary(Of String, Font)
        Private _pressed, _dragging As Boolean
        Private _downY, _downOffset As Integer

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            DoubleBuffered = True
            Controls.Add(_bar)
            AddHandler _bar.ValueChanged, Sub() If Not _syncingBar Then ScrollTo(_bar.Value)
        End Sub

        Public Sub AddItem(ByVal item As ISenseListItem)
            _items.Add(item)
            Adopt(item)
            RefreshLayout()
        End Sub

        Public Sub RemoveItem(ByVal item As ISenseListItem)
            _items.Remove(item)
            If _focused Is item Then _focused = Nothing
            RefreshLayout()
        End Sub

        ' Empties the list and goes back to a fresh root level.
        Public Sub Clear()
            _items.Clear()
            _levels.Clear()
            _focused = Nothing
            _offset = 0
            RefreshLayout()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As ISenseListItem
            Get
                If index < 0 OrElse index >= _items.Count Then Return Nothing
                Return _items(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal name As String) As ISenseListItem
            Get
                Return _items.Find(Function(i) i.Name = name)
            End Get
        End Property

        ' The item last tapped.
        Public Property FocusedItem As ISenseListItem
            Get
                Return _focused
            End Get
            Set(ByVal value As ISenseListItem)
                _focused = value
                Invalidate()
            End Set
        End Property

        Public Sub BeginUpdate()
            _updating += 1
        End Sub

        Public Sub EndUpdate()
            _updating = Math.Max(0, _updating - 1)
            RefreshLayout()
        End Sub

        ' Repaints now.
        Public Shadows Sub Update()
            RefreshLayout()
            MyBase.Update()
        End Sub

        Friend Function IndexOfItem(ByVal item As ISenseListItem) As Integer
            Return _items.IndexOf(item)
        End Function

        Private Sub Adopt(ByVal item As ISenseListItem)
            Dim b As SenseListItemBase = TryCast(item, SenseListItemBase)
            If b IsNot Nothing Then b.Owner = Me
        End Sub

        Private Sub ShowLevel(ByVal items As List(Of ISenseListItem), ByVal offset As Integer)
            _items = items
            _items.ForEach(AddressOf Adopt)
            _offset = offset
            RefreshLayout()
        End Sub

        ' Opens a more item: its Children (copied) become the displayed list.
        Friend Sub ShowChildren(ByVal item As ISenseListItem)
            Dim cancel As Boolean = False
            RaiseEvent OnBeforeShowItemChildren(item, cancel)
            If cancel Then Return
            _levels.Push(New Level With {.Item = item, .Items = New List(Of ISenseListItem)(_items), .Offset = _offset})
            ShowLevel(New List(Of ISenseListItem)(If(item.Children, New List(Of ISenseListItem))), 0)
            RaiseEvent OnShowItemChildren(item)
        End Sub

        ' Goes back to the level shown before the last ShowChildren; does nothing at the root.
        Public Sub ShowParent()
            If _levels.Count = 0 Then Return
            Dim lvl As Level = _levels.Pop()
            ShowLevel(lvl.Items, lvl.Offset)
            RaiseEvent OnHideItemChildren(lvl.Item)
        End Sub

        ' Width of the item rows: client width less the scroll bar when it shows.
        Friend ReadOnly Property ContentWidth As Integer
            Get
                Return Math.Max(0, ClientSize.Width - If(_barShown, _bar.Width, 0))
            End Get
        End Property

        ' Item rectangle in client coordinates (scroll offset applied), Empty when not displayed.
        Friend Function ItemRectangle(ByVal item As ISenseListItem) As Rectangle
            Dim y As Integer = -_offset
            For Each it As ISenseListItem In _items
                If it Is item Then Return New Rectangle(0, y, ContentWidth, it.Height)
                y += it.Height
            Next
            Return Rectangle.Empty
        End Function

        Private ReadOnly Property TotalHeight As Integer
            Get
                Dim h As Integer = 0
                For Each it As ISenseListItem In _items
                    h += it.Height
                Next
                Return h
            End Get
        End Property

        Public Sub ScrollIntoView(ByVal item As ISenseListItem)
            Dim r As Rectangle = ItemRectangle(item)
            If r.IsEmpty Then Return
            If r.Top < 0 Then
                ScrollTo(_offset + r.Top)
            ElseIf r.Bottom > ClientSize.Height Then
                ScrollTo(_offset + r.Bottom - ClientSize.Height)
            End If
        End Sub

        Private Sub ScrollTo(ByVal offset As Integer)
            offset = Math.Max(0, Math.Min(offset, TotalHeight - ClientSize.Height))
            If offset = _offset Then Return
            _offset = offset
            RefreshLayout()
        End Sub

        Friend Sub ItemChanged()
            If _updating = 0 Then Invalidate()
        End Sub

        ' Updates the scroll bar and the hosted editors, then repaints.
        Private Sub RefreshLayout()
            If _updating > 0 OrElse IsDisposed Then Return
            Dim total As Integer = TotalHeight
            Dim viewH As Integer = ClientSize.Height
            _offset = Math.Max(0, Math.Min(_offset, total - viewH))
            _barShown = total > viewH AndAlso viewH > 0
            _syncingBar = True
            _bar.SetBounds(ClientSize.Width - _bar.Width, 0, _bar.Width, viewH)
            If _barShown Then
                _bar.Minimum = 0
                _bar.Maximum = total - 1
                _bar.LargeChange = Math.Max(1, viewH)
                _bar.SmallChange = 22
                _bar.Value = _offset
            End If
            _bar.Visible = _barShown
            _syncingBar = False
            LayoutHosted()
            Invalidate()
        End Sub

        ' Places the editors of the displayed editable rows; removes the others.
        Private Sub LayoutHosted()
            Dim needed As New List(Of Control)
            Dim y As Integer = -_offset
            For Each it As ISenseListItem In _items
                Dim h As SenseHostItemBase = TryCast(it, SenseHostItemBase)
                If h IsNot Nothing Then
                    Dim c As Control = h.HostedControl
                    h.SyncControl()
                    needed.Add(c)
                    If Not Controls.Contains(c) Then Controls.Add(c)
                    c.SetBounds(8, y + 21, Math.Max(20, ContentWidth - 16), c.Height)
                    c.Visible = y + it.Height > 0 AndAlso y < ClientSize.Height
                End If
                y += it.Height
            Next
            For Each c As Control In _hosted
                If Not needed.Contains(c) Then Controls.Remove(c)
            Next
            _hosted.Clear()
            _hosted.AddRange(needed)
        End Sub

        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            RefreshLayout()
        End Sub

        ' Cached font; an empty name or a size of 0 falls back to the control's Font.
        Friend Function GetFont(ByVal name As String, ByVal size As Single, Optional ByVal style As FontStyle = FontStyle.Regular) As Font
            If String.IsNullOrEmpty(name) Then name = Font.FontFamily.Name
            If size <= 0 Then size = Font.Size
            Dim key As String = name & "|" & size & "|" & CInt(style)
            Dim f As Font = Nothing
            If Not _fonts.TryGetValue(key, f) Then
                Try
                    f = New Font(name, size, style)
                Catch ex As ArgumentException
                    f = New Font(Font.FontFamily, size, style)
                End Try
                _fonts(key) = f
            End If
            Return f
        End Function

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(SenseColors.List_Background)
            Dim y As Integer = -_offset
            Dim w As Integer = ContentWidth
            For Each it As ISenseListItem In _items
                Dim h As Integer = it.Height
                Dim b As SenseListItemBase = TryCast(it, SenseListItemBase)
                If b IsNot Nothing AndAlso y + h > 0 AndAlso y < ClientSize.Height Then
                    Dim r As New Rectangle(0, y, w, h)
                    g.SetClip(r)
                    If it Is _focused Then
                        Using br As New SolidBrush(Color.FromArgb(45, SenseColors.HighLight))
                            g.FillRectangle(br, r)
                        End Using
                    End If
                    b.Paint(Me, g, r)
                    g.ResetClip()
                End If
                y += h
            Next
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                For Each f As Font In _fonts.Values
                    f.Dispose()
                Next
                _fonts.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub

        ' A left press and release without dragging is a tap; a drag scrolls the list.
        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            If e.Button <> MouseButtons.Left Then Return
            _pressed = True
            _dragging = False
            _downY = e.Y
            _downOffset = _offset
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            If Not _pressed Then Return
            If Not _dragging AndAlso Math.Abs(e.Y - _downY) > Math.Max(4, MinimumMovement) Then _dragging = True
            If _dragging Then ScrollTo(_downOffset - (e.Y - _downY))
        End Sub

        Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            If e.Button <> MouseButtons.Left OrElse Not _pressed Then Return
            _pressed = False
            If Not _dragging Then TapAt(e.Location)
            _dragging = False
        End Sub

        Protected Overrides Sub OnMouseWheel(ByVal e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            ScrollTo(_offset - e.Delta * 44 \ 120)
        End Sub

        Private Sub TapAt(ByVal pt As Point)
            If pt.X < 0 OrElse pt.X >= ContentWidth Then Return
            Dim y As Integer = -_offset
            For Each it As ISenseListItem In _items
                If pt.Y >= y AndAlso pt.Y < y + it.Height Then
                    _focused = it
                    Invalidate()
                    Dim b As SenseListItemBase = TryCast(it, SenseListItemBase)
                    If b IsNot Nothing Then b.Tap(Me, pt.X, ContentWidth)
                    Return
                End If
                y += it.Height
            Next
        End Sub

    End Class

End Namespace
