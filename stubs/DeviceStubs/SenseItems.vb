' Stand-in for the StedySoft SenseSDK list items of Windows Mobile: the item classes IxraZo puts in a
' SenseListControl, each drawing itself and reacting to taps.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.Windows.Forms
Imports StedySoft.SenseSDK.DrawingCE

Namespace StedySoft.SenseSDK

    ' Common part of every item: identity, children, owner list, geometry.
    Public MustInherit Class SenseListItemBase
        Implements SenseListControl.ISenseListItem

        Friend Owner As SenseListControl

        Public Property Tag As Object Implements SenseListControl.ISenseListItem.Tag
        Public Property Name As String = "" Implements SenseListControl.ISenseListItem.Name
        Public Property Children As New List(Of SenseListControl.ISenseListItem) Implements SenseListControl.ISenseListItem.Children
        Public Property Visible As Boolean = True
        Public Property ButtonAnimation As Boolean
        Public Property ShowSeparator As Boolean = True
        Public Property ProcessEntireButton As Boolean

        ' Position in the owner's displayed items, -1 when not shown.
        Public ReadOnly Property Index As Integer Implements SenseListControl.ISenseListItem.Index
            Get
                Return If(Owner Is Nothing, -1, Owner.IndexOfItem(Me))
            End Get
        End Property

        Public Overridable ReadOnly Property Height As Integer Implements SenseListControl.ISenseListItem.Height
            Get
                Return 44
            End Get
        End Property

        Public ReadOnly Property Width As Integer Implements SenseListControl.ISenseListItem.Width
            Get
                Return If(Owner Is Nothing, 0, Owner.ContentWidth)
            End Get
        End Property

        ' The row in the list's client coordinates, scroll offset applied.
        Public ReadOnly Property ClientRectangle As Rectangle Implements SenseListControl.ISenseListItem.ClientRectangle
            Get
                Return If(Owner Is Nothing, Rectangle.Empty, Owner.ItemRectangle(Me))
            End Get
        End Property

        Protected Sub Changed()
            If Owner IsNot Nothing Then Owner.ItemChanged()
        End Sub

        Friend MustOverride Sub Paint(ByVal list As SenseListControl, ByVal g As Graphics, ByVal r As Rectangle)

        ' x is measured from the row's left edge; width is the row width.
        Friend Overridable Sub Tap(ByVal list As SenseListControl, ByVal x As Integer, ByVal width As Integer)
        End Sub

        Protected Sub PaintSeparator(ByVal g As Graphics, ByVal r As Rectangle)
            If ShowSeparator Then g.DrawLine(Pens.LightGray, r.Left + 4, r.Bottom - 1, r.Right - 4, r.Bottom - 1)
        End Sub

        Friend Shared Sub DrawText(ByVal g As Graphics, ByVal text As String, ByVal f As Font, ByVal c As Color, ByVal r As RectangleF)
            If String.IsNullOrEmpty(text) OrElse r.Width <= 0 Then Return
            Using b As New SolidBrush(c), sf As New StringFormat With {.LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.NoWrap}
                g.DrawString(text, f, b, r, sf)
            End Using
        End Sub
    End Class

    ' Row with a thumbnail, a primary and a secondary text; subclasses keep a zone on the right.
    Public MustInherit Class SensePanelItemBase
        Inherits SenseListItemBase

        Private _primary, _secondary As String
        Private _thumb As Image
        Private _ithumb As Microsoft.Drawing.IImage

        Public Property PrimaryText As String
            Get
                Return _primary
            End Get
            Set(ByVal value As String)
                _primary = value
                Changed()
            End Set
        End Property

        Public Property SecondaryText As String
            Get
                Return _secondary
            End Get
            Set(ByVal value As String)
                _secondary = value
                Changed()
            End Set
        End Property

        ' Drawn in preference to IThumbnail.
        Public Property Thumbnail As Image
            Get
                Return _thumb
            End Get
            Set(ByVal value As Image)
                _thumb = value
                Changed()
            End Set
        End Property

        Public Property IThumbnail As Microsoft.Drawing.IImage
            Get
                Return _ithumb
            End Get
            Set(ByVal value As Microsoft.Drawing.IImage)
                _ithumb = value
                Changed()
            End Set
        End Property

        ' Width kept free on the right for the check box or the arrow.
        Protected RightZone As Integer

        Friend Overrides Sub Paint(ByVal list As SenseListControl, ByVal g As Graphics, ByVal r As Rectangle)
            Dim x As Integer = r.X + 6
            If _thumb IsNot Nothing OrElse _ithumb IsNot Nothing Then
                Dim tr As New Rectangle(r.X + 6, r.Y + (r.Height - 32) \ 2, 32, 32)
                If _thumb IsNot Nothing Then g.DrawImage(_thumb, tr) Else _ithumb.Draw(g, tr)
                x = tr.Right + 6
            End If
            Dim f1 As Font = list.GetFont(SenseFontNames.Panel_Large, SenseFontSizes.Panel_Large)
            Dim f2 As Font = list.GetFont(SenseFontNames.Panel_Large, f1.Size * 0.8F)
            Dim w As Integer = r.Right - RightZone - x - 2
            If String.IsNullOrEmpty(_secondary) Then
                DrawText(g, _primary, f1, Color.Black, New RectangleF(x, r.Y, w, r.Height))
            Else
                Dim h1 As Single = f1.GetHeight(g) + 2
                DrawText(g, _primary, f1, Color.Black, New RectangleF(x, r.Y + 3, w, h1))
                DrawText(g, _secondary, f2, Color.DimGray, New RectangleF(x, r.Y + 3 + h1, w, r.Height - 5 - h1))
            End If
            PaintSeparator(g, r)
        End Sub
    End Class

    Public Class SensePanelItem
        Inherits SensePanelItemBase

        Public Event OnClick(ByVal Sender As Object)

        Friend Overrides Sub Tap(ByVal list As SenseListControl, ByVal x As Integer, ByVal width As Integer)
            RaiseEvent OnClick(Me)
        End Sub
    End Class

    ' Row with a check box in its right-hand CheckZone pixels; tapping the box flips Status.
    Public Class SensePanelCheckboxItem
        Inherits SensePanelItemBase

        Public Const CheckZone As Integer = 36

        Public Delegate Sub ClickEventHandler(ByVal Sender As Object)
        Public Delegate Sub StatusEventHandler(ByVal Sender As Object, ByVal Status As ItemStatus)
        Public Event OnClick As ClickEventHandler
        Public Event OnStatusChanged As StatusEventHandler

        Private _status As ItemStatus

        ' Setting it from code raises no event.
        Public Property Status As ItemStatus
            Get
                Return _status
            End Get
            Set(ByVal value As ItemStatus)
                _status = value
                Changed()
            End Set
        End Property

        Public Sub New()
            RightZone = CheckZone
        End Sub

        Friend Overrides Sub Paint(ByVal list As SenseListControl, ByVal g As Graphics, ByVal r As Rectangle)
            MyBase.Paint(list, g, r)
            Dim box As New Rectangle(r.Right - CheckZone + 9, r.Y + (r.Height - 18) \ 2, 18, 18)
            g.FillRectangle(Brushes.White, box)
            g.DrawRectangle(Pens.Gray, box)
            If CInt(_status) = 1 Then
                Using p As New Pen(SenseColors.HighLight, 3)
                    g.DrawLines(p, {New Point(box.X + 3, box.Y + 9), New Point(box.X + 7, box.Y + 14), New Point(box.X + 15, box.Y + 3)})
                End Using
            End If
        End Sub

        Friend Overrides Sub Tap(ByVal list As SenseListControl, ByVal x As Integer, ByVal width As Integer)
            If x >= width - CheckZone Then
                _status = If(CInt(_status) = 1, ItemStatus.Unchecked, ItemStatus.Checked)
                Changed()
                RaiseEvent OnStatusChanged(Me, _status)
            Else
                RaiseEvent OnClick(Me)
            End If
        End Sub
    End Class

    ' Row with a ">" arrow; its open zone (the whole row when ProcessEntireButton, else the right-hand
    ' ArrowZone pixels) shows its Children one level down.
    Public Class SensePanelMoreItem
        Inherits SensePanelItemBase

        Public Const ArrowZone As Integer = 40

        Public Event OnClick(ByVal Sender As Object)

        Public Sub New()
            RightZone = ArrowZone
        End Sub

        Public Sub New(ByVal name As String)
            Me.New()
            Me.Name = name
        End Sub

        Friend Overrides Sub Paint(ByVal list As SenseListControl, ByVal g As Graphics, ByVal r As Rectangle)
            MyBase.Paint(list, g, r)
            Dim cx As Integer = r.Right - ArrowZone \ 2, cy As Integer = r.Y + r.Height \ 2
            If Not ProcessEntireButton Then g.DrawLine(Pens.Gainsboro, r.Right - ArrowZone, r.Y + 6, r.Right - ArrowZone, r.Bottom - 7)
            Using p As New Pen(Color.Gray, 3)
                g.DrawLines(p, {New Point(cx - 4, cy - 8), New Point(cx + 4, cy), New Point(cx - 4, cy + 8)})
            End Using
        End Sub

        Friend Overrides Sub Tap(ByVal list As SenseListControl, ByVal x As Integer, ByVal width As Integer)
            If ProcessEntireButton OrElse x >= width - ArrowZone Then
                list.ShowChildren(Me)
            Else
                RaiseEvent OnClick(Me)
            End If
        End Sub
    End Class

    ' Band that separates groups of rows; taps do nothing.
    Public Class SensePanelDividerItem
        Inherits SenseListItemBase

        Private _text As String

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
                Changed()
            End Set
        End Property

        Public Overrides ReadOnly Property Height As Integer
            Get
                Return 22
            End Get
        End Property

        Friend Overrides Sub Paint(ByVal list As SenseListControl, ByVal g As Graphics, ByVal r As Rectangle)
            Using b As New SolidBrush(SenseColors.HighLight)
                g.FillRectangle(b, r)
            End Using
            DrawText(g, _text, list.GetFont(SenseFontNames.Divider, SenseFontSizes.Divider, FontStyle.Bold), SenseColors.Divider,
                     New RectangleF(r.X + 6, r.Y, r.Width - 12, r.Height))
        End Sub
    End Class

    ' Editable row: a small label on top and a real editor control that the list places under it.
    Public MustInherit Class SenseHostItemBase
        Inherits SenseListItemBase

        Private _label As String

        Public Property LabelText As String
            Get
                Return _label
            End Get
            Set(ByVal value As String)
                _label = value
                Changed()
            End Set
        End Property

        Friend MustOverride ReadOnly Property HostedControl As Control

        Friend Overridable Sub SyncControl()
        End Sub

        Public Overrides ReadOnly Property Height As Integer
            Get
                Return 48
            End Get
        End Property

        Friend Overrides Sub Paint(ByVal list As SenseListControl, ByVal g As Graphics, ByVal r As Rectangle)
            Dim f As Font = list.GetFont(SenseFontNames.Panel_Large, SenseFontSizes.Panel_Large * 0.8F)
            DrawText(g, _label, f, Color.DimGray, New RectangleF(r.X + 6, r.Y + 2, r.Width - 12, 18))
            PaintSeparator(g, r)
        End Sub

        Friend Overrides Sub Tap(ByVal list As SenseListControl, ByVal x As Integer, ByVal width As Integer)
            HostedControl.Focus()
        End Sub
    End Class

    Public Class SensePanelTextboxItem
        Inherits SenseHostItemBase

        Private ReadOnly _box As New TextBox

        Public Property Text As String
            Get
                Return _box.Text
            End Get
            Set(ByVal value As String)
                _box.Text = value
            End Set
        End Property

        Friend Overrides ReadOnly Property HostedControl As Control
            Get
                Return _box
            End Get
        End Property
    End Class

    ' Password-style row: Text is the label, MaskedEdit the text box, Value its text.
    Public Class SensePanelMaskedEditItem
        Inherits SenseHostItemBase

        Public ReadOnly Property MaskedEdit As New TextBox

        Public Property Text As String
            Get
                Return LabelText
            End Get
            Set(ByVal value As String)
                LabelText = value
            End Set
        End Property

        Public Property Value As String
            Get
                Return MaskedEdit.Text
            End Get
            Set(ByVal value As String)
                MaskedEdit.Text = value
            End Set
        End Property

        Friend Overrides ReadOnly Property HostedControl As Control
            Get
                Return MaskedEdit
            End Get
        End Property
    End Class

    ' Row with a drop-down list; Items is the source, the ComboBox is refilled from it when shown.
    Public Class SensePanelComboItem
        Inherits SenseHostItemBase

        Public Class Item
            Public Sub New(ByVal text As String, ByVal value As Object)
                Me.Text = text
                Me.Value = value
            End Sub

            Public Property Text As String
            Public Property Value As Object

            Public Overrides Function ToString() As String
                Return Text
            End Function
        End Class

        Private ReadOnly _combo As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Private _selected As Integer = -1
        Private _syncing As Boolean

        Public ReadOnly Property Items As New List(Of Item)

        Public Sub New()
            AddHandler _combo.SelectedIndexChanged, Sub() If Not _syncing Then _selected = _combo.SelectedIndex
        End Sub

        Public Property SelectedIndex As Integer
            Get
                Return _selected
            End Get
            Set(ByVal value As Integer)
                _selected = value
                SyncControl()
            End Set
        End Property

        Public ReadOnly Property SelectedValue As Object
            Get
                If _selected < 0 OrElse _selected >= Items.Count Then Return Nothing
                Return Items(_selected).Value
            End Get
        End Property

        Friend Overrides ReadOnly Property HostedControl As Control
            Get
                Return _combo
            End Get
        End Property

        Friend Overrides Sub SyncControl()
            _syncing = True
            If _combo.Items.Count <> Items.Count Then
                _combo.BeginUpdate()
                _combo.Items.Clear()
                _combo.Items.AddRange(Items.ToArray())
                _combo.EndUpdate()
            End If
            _combo.SelectedIndex = If(_selected >= 0 AndAlso _selected < Items.Count, _selected, -1)
            _syncing = False
        End Sub
    End Class

    Public Class SensePanelNumericItem
        Inherits SenseHostItemBase

        Private ReadOnly _num As New NumericUpDown With {.Minimum = Integer.MinValue, .Maximum = Integer.MaxValue}

        Public Property Value As Integer
            Get
                Return CInt(_num.Value)
            End Get
            Set(ByVal value As Integer)
                _num.Value = value
            End Set
        End Property

        Friend Overrides ReadOnly Property HostedControl As Control
            Get
                Return _num
            End Get
        End Property
    End Class

End Namespace
