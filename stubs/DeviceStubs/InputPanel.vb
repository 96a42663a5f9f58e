' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the Windows Mobile soft keyboard: it keeps the
' Enabled state and reports a keyboard rectangle at the bottom of the screen, but shows nothing.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Microsoft.WindowsCE.Forms

    Public Class InputPanel
        Inherits Component

        Private Const KeyboardHeight As Integer = 80
        Private _enabled As Boolean

        Public Event EnabledChanged As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        ' Setting a different value raises EnabledChanged.
        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                If value = _enabled Then Return
                _enabled = value
                RaiseEvent EnabledChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ' Where the keyboard would be: the bottom KeyboardHeight pixels of the primary screen.
        Public ReadOnly Property Bounds As Rectangle
            Get
                Dim s As Rectangle = Screen.PrimaryScreen.Bounds
                Return New Rectangle(s.X, s.Bottom - KeyboardHeight, s.Width, KeyboardHeight)
            End Get
        End Property
    End Class

End Namespace
