' Stand-in for Microsoft.Drawing imaging of Windows Mobile (the IImage / ImagingFactory COM wrapper):
' loads pictures into plain GDI+ bitmaps that the SenseSDK list stand-in draws.
Imports System.Drawing
Imports System.IO

Namespace Microsoft.Drawing

    Public Interface IImage
        ' Draws the picture scaled to fit inside bounds, keeping its proportions.
        Sub Draw(ByVal g As Graphics, ByVal bounds As Rectangle)
    End Interface

    Public Enum BufferDisposalFlag
        None = 0
        GlobalFree = 1
        VirtualFree = 2
    End Enum

    Public Class ImagingFactory

        Private Shared ReadOnly _instance As New ImagingFactory

        Public Shared Function GetImaging() As ImagingFactory
            Return _instance
        End Function

        ' Throws when the file is missing or is not a picture.
        Public Sub CreateImageFromFile(ByVal path As String, ByRef image As IImage)
            If Not File.Exists(path) AndAlso path.Contains("\") Then path = path.Replace("\"c, "/"c)
            Dim bytes As Byte() = File.ReadAllBytes(path)
            image = Load(bytes, bytes.Length)
        End Sub

        Public Sub CreateImageFromBuffer(ByVal buffer As Byte(), ByVal size As UInteger, ByVal flag As BufferDisposalFlag, ByRef image As IImage)
            image = Load(buffer, CInt(Math.Min(size, CUInt(buffer.Length))))
        End Sub

        ' The bitmap is copied so that no stream stays open behind it.
        Private Shared Function Load(ByVal bytes As Byte(), ByVal count As Integer) As IImage
            Using ms As New MemoryStream(bytes, 0, count), src As New Bitmap(ms)
                Return New BitmapImage(New Bitmap(src))
            End Using
        End Function

        Private Class BitmapImage
            Implements IImage

            Private ReadOnly _bmp As Bitmap

            Public Sub New(ByVal bmp As Bitmap)
                _bmp = bmp
            End Sub

            Public Sub Draw(ByVal g As Graphics, ByVal bounds As Rectangle) Implements IImage.Draw
                Dim scale As Double = Math.Min(bounds.Width / _bmp.Width, bounds.Height / _bmp.Height)
                Dim w As Integer = Math.Max(1, CInt(_bmp.Width * scale)), h As Integer = Math.Max(1, CInt(_bmp.Height * scale))
                g.DrawImage(_bmp, bounds.X + (bounds.Width - w) \ 2, bounds.Y + (bounds.Height - h) \ 2, w, h)
            End Sub
        End Class
    End Class

End Namespace
