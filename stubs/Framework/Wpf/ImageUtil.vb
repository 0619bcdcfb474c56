' Stand-in for the host's WPF helpers (TORTERIO.Wpf.Common.ImageUtil): GDI+ images and icons as WPF image sources.
Imports System.IO
Imports System.Windows.Media
Imports System.Windows.Media.Imaging

Namespace TORTERIO.Wpf.Common
    Public Class ImageUtil
        ''' <summary>The image as a frozen WPF bitmap (read through a PNG copy, so the GDI+ image may be disposed).</summary>
        Public Shared Function FromImage(ByVal image As System.Drawing.Image) As ImageSource
            If image Is Nothing Then Return Nothing
            Using stream As New MemoryStream()
                image.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
                stream.Position = 0
                Dim bitmap As New BitmapImage()
                bitmap.BeginInit()
                bitmap.CacheOption = BitmapCacheOption.OnLoad
                bitmap.StreamSource = stream
                bitmap.EndInit()
                bitmap.Freeze()
                Return bitmap
            End Using
        End Function

        Public Shared Function FromIcon(ByVal icon As System.Drawing.Icon) As ImageSource
            If icon Is Nothing Then Return Nothing
            Using bitmap As System.Drawing.Bitmap = icon.ToBitmap()
                Return FromImage(bitmap)
            End Using
        End Function
    End Class
End Namespace
