''' <summary>
''' A find dialog: searching stores the keyword from keywordT in f and repaints overviewp, whose
''' paint handler renders a code image for that keyword, shrinks it to fit if needed, and circles
''' each match in red. Painting sets the scale factors sx and sy, which a click uses to turn a panel
''' point into scroll positions on mm before refreshing sheet; a double click does the same and then
''' closes.
''' </summary>
Public Class findC
    Dim f As String = ""
    Dim sx As Double
    Dim sy As Double

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub findB_Click(sender As System.Object, e As System.EventArgs) Handles findB.Click
        f = keywordT.Text
        Me.overviewp.Refresh()
    End Sub

    Private Sub overviewP_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles overviewp.MouseClick
        ' Panel pixels times the scale give image pixels, offset by 50 and 30 and clamped to the
        ' scroll range; with sx = 2, a click at X = 100 gives 150.
        mm.scrollH.Value = Math.Max(0, Math.Min(mm.scrollH.Maximum, CInt(e.X * sx) - 50))
        mm.scrollV.Value = Math.Max(0, Math.Min(CInt(e.Y * sy) - 30, mm.scrollV.Maximum))
        sheet.doUrefresh("find")
    End Sub

    Private Sub overviewP_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles overviewp.MouseDoubleClick
        overviewP_MouseClick(sender, e)
        Me.Close()
    End Sub

    Private Sub overviewP_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles overviewp.Paint


        Dim newmatch As New indexC(Me.f)
        Dim ci As Image = getCodeImg(1, newmatch)
        Dim g As Graphics = e.Graphics
        Dim p As Panel = Me.Panel1
        With overviewp
            ' The image is drawn at full size with scale 1 only when both sides are smaller than
            ' Panel1.
            If (ci.Width < p.Width And ci.Height < p.Height) Then
                .Width = p.Width
                .Height = p.Height
                g.DrawImage(ci, 0, 0)
                sx = 1
                sy = 1
            Else
                Dim w As Integer
                Dim h As Integer
                ' The wider relative side limits the fit, at no more than half the image size; for
                ' a 2000x500 image in a 400x300 panel, w = 400, h = 100, and sx = sy = 5.
                If CDbl(ci.Width) / ci.Height > CDbl(.Width) / .Height Then
                    w = Math.Min(.Width, ci.Width \ 2)
                    h = (w * ci.Height) \ ci.Width
                Else
                    h = Math.Min(.Height, ci.Height \ 2)
                    w = (h * ci.Width) \ ci.Height
                End If
                sx = CDbl(ci.Width) / w
                sy = CDbl(ci.Height) / h

                g.DrawImage(ci, 0, 0, w, h)

                Using redPen As New Pen(Color.Red, 4)
                    For Each m In newmatch.match
                        ' The centre of each match box is shifted by the rect origin, then divided
                        ' by the scale.
                        Dim pp As New Point(CInt((m.bx + m.bWidth \ 2 - newmatch.rect.Left) / sx), CInt((m.by + m.bTopHeight \ 2 - newmatch.rect.Top + 5) / sy))
                        g.DrawEllipse(redPen, pp.X - 6, pp.Y - 6, 12, 12)
                    Next
                End Using
            End If
        End With
        ' The image is built anew on each paint, so it is released here.
        ci.Dispose()
    End Sub
    Public Sub init()
        Me.ActiveControl = keywordT
        keywordT.SelectAll()
        overviewp.Refresh()
    End Sub

    Private Sub find_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize
        ' overviewp is only assigned after InitializeComponent, so Resize can fire while it is
        ' still Nothing.
        If overviewp IsNot Nothing Then overviewp.Refresh()
    End Sub


    Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        overviewp = New NonFlickerPanel(Me.Panel1)
        overviewp.BackColor = Color.White

    End Sub

    Private Sub closeb_Click(sender As System.Object, e As System.EventArgs) Handles closeb.Click
        Me.Close()
    End Sub
End Class
