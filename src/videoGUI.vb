Imports System.Drawing

Public Class videoGUI : Inherits GUIBase.gui
    Dim propF As New vplib.propImage

    Public Sub New()
        sprites.init(2)
    End Sub

    Public Overrides Sub activate()
        MyBase.activate()
    End Sub

    Public Overrides Function updateDynamic() As Boolean
        ' Always reports a change, so the frame is redrawn every cycle.
        Return 1
    End Function


    Public Overrides Function drawDynamic(ByVal g As Graphics) As Boolean
        sprites.fillRectangle(g, 0, rect)
        ' With no data from tv, only the background is drawn.
        If vpwidget.globals.extd.tv.data Is Nothing OrElse vpwidget.globals.extd.tv.data.Length = 0 Then Return 0

        Try
            vplib.OpenCVBgnd.doframe(propF)

            propF.bm_bytes.LockBitmap()
            ' Copies a fixed 144000 bytes of frame data into the locked bitmap buffer. Any
            ' exception is ignored, and Finally always unlocks the bitmap.
            Array.Copy(propF.id, propF.bm_bytes.ImageBytes, 144000)

        Catch
        Finally
            propF.bm_bytes.UnlockBitmap()

        End Try

        ' The frame is scaled into rect, and only after a frame with positive width has been read.
        If propF.width > 0 Then g.DrawImage(propF.bm, rect, New Rectangle(0, 0, propF.width, propF.height), GraphicsUnit.Pixel)
    End Function

End Class
