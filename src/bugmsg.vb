' Shows one error report as a red-bordered panel sized to its text. upd measures a bugm's title,
' message and copy caption, sizes the panel, places the copy strip and repaints. The click
' handlers clear the report or copy it, and bugm builds the text from plain strings or from a
' compile error.
Imports System.Drawing.Drawing2D
Public Class bugmsg
    Inherits NonFlickerPanel
    Private mm As bugm
    Private bfont As New Font(Me.Font, FontStyle.Bold)
    Private cc As Rectangle
    Public Sub New()

    End Sub
    Public Sub upd(ByVal m As bugm)
        Dim sz1 = extd.gfxnull.MeasureString(m.msg, Me.Font, New SizeF(600, 300))
        Dim sz2 = extd.gfxnull.MeasureString(m.title, bfont, New SizeF(600, 300))
        ' Height leaves 20 pixels above the message for the title and 20 below it, where the
        ' 15-pixel copy strip sits.
        Me.Height = CInt(sz1.Height) + 40
        Dim sz3 = extd.gfxnull.MeasureString("Copy to clipboard", bcfont, New SizeF(600, 300))
        Me.Width = CInt(Math.Max(Math.Max(sz2.Width, sz1.Width), sz3.Width)) + 10
        cc.X = Me.Width - sz3.Width
        cc.Y = Me.Height - 15
        cc.Width = sz3.Width
        cc.Height = 15
        mm = m
        Refresh()
    End Sub

    Private Sub bugmsg_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Click
        sheet.clearbug()
    End Sub

    Private Sub bugmsg_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        If cc.Contains(e.Location) Then
            extd.setclipboardtxt(mm.msg & mm.log)
        End If
    End Sub

    Private Sub bugmsg_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim gfx = e.Graphics
        gfx.DrawRectangle(Pens.Red, 0, 0, Me.Width - 1, Me.Height - 1)
        ' The compile-error band is placed from the bottom edge: with Height 140 and a 13-pixel
        ' font it spans y 93 to 106, just above the message's last line, which ends near y 120.
        If mm.hasce Then
            gfx.FillRectangle(Brushes.LightCoral, 1, Me.Height - 34 - Me.Font.Height, Me.Width - 2, Me.Font.Height)
        End If
        gfx.DrawString(mm.title, bfont, Brushes.Black, 0, 0)
        gfx.DrawString(mm.msg, Me.Font, Brushes.Blue, New RectangleF(0, 20, 600, 300))
        gfx.FillRectangle(Brushes.DarkRed, Me.Width - 12, 3, 10, 10)
        gfx.DrawString("x", bcfont, Brushes.White, Me.Width - 12, 0)
        gfx.FillRectangle(Brushes.DarkBlue, cc)
        gfx.DrawString("Copy to clipboard", bcfont, Brushes.White, cc.Location)
        gfx = Nothing
    End Sub


End Class
Public Class bugm
    Public msg, title, log As String
    Public ce As compilerC.CompileErr
    Public hasce As Boolean
    Public Sub New(ByVal t As String, ByVal m As String, ByVal l As String)
        title = t
        msg = m
        hasce = False
        log = l
    End Sub
    Public Sub New(ByVal t As String, ByVal m As compilerC.CompileErr, ByVal where As String, ByVal l As String)
        title = t
        ce = m
        hasce = True
        Dim code As String = String.Format("{1}{1}Code from {0}{1}{5} {2}{1}{6} {3}{1}{7} {4}", where, vbCrLf, m.l1, m.l2, m.l3, m.line - 1, m.line, m.line + 1)
        msg = String.Format("{0}{1}{2}{3}", m.Error, vbCrLf, m.Detail, code)
        ' Starts with a line break because the copy handler appends log straight after msg.
        log = vbCrLf & "Log:" & vbCrLf & l
    End Sub

End Class
