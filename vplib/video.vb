Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Namespace vplib
    ''' <summary>
    ''' The bytes of a bitmap, locked for copying.
    ''' </summary>
    Public Class bmbytes
        Private bm As Bitmap
        Private bd As BitmapData
        Public ImageBytes As Byte()

        Public Sub New(ByVal b As Bitmap)
            bm = b
        End Sub

        Public Sub LockBitmap()
            bd = bm.LockBits(New Rectangle(0, 0, bm.Width, bm.Height), ImageLockMode.ReadWrite, bm.PixelFormat)
            If ImageBytes Is Nothing OrElse ImageBytes.Length <> bd.Stride * bd.Height Then
                ReDim ImageBytes(bd.Stride * bd.Height - 1)
            End If
            Marshal.Copy(bd.Scan0, ImageBytes, 0, ImageBytes.Length)
        End Sub

        Public Sub UnlockBitmap()
            If bd Is Nothing Then Return
            Marshal.Copy(ImageBytes, 0, bd.Scan0, ImageBytes.Length)
            bm.UnlockBits(bd)
            bd = Nothing
        End Sub
    End Class

    ''' <summary>
    ''' A video frame from the device: 240 x 200 pixels, 3 bytes a pixel (144000 bytes).
    ''' </summary>
    Public Class propImage
        Public width As Integer
        Public height As Integer
        Public id As Byte() = New Byte(143999) {}
        Public bm As New Bitmap(240, 200, PixelFormat.Format24bppRgb)
        Public bm_bytes As New bmbytes(bm)
    End Class

    Public Class OpenCVBgnd
        ''' <summary>
        ''' takes the latest received video data into the frame.
        ''' </summary>
        Public Shared Sub doframe(ByVal p As propImage)
            Dim tv = vpwidget.globals.extd.tv
            If tv.data Is Nothing Then Return
            Dim n As Integer = Math.Min(tv.data.Length, p.id.Length)
            Array.Copy(tv.data, p.id, n)
            p.width = p.bm.Width
            p.height = p.bm.Height
        End Sub
    End Class
End Namespace
