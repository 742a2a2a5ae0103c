''' <summary>
''' Shows a yellow drop-down list of strings over globals.sheet. init fills and places it, mouse
''' moves track the hovered row and repaint it red, and a click moves the focus out of tb. done
''' writes the hovered item into tb.Text and hides the list.
''' </summary>
Public Class comboc
    Inherits NonFlickerPanel

    Public items As New List(Of String)
    Dim hov As Integer
    Dim rh As Integer
    Dim v As String

    Sub done()
        ' With no row hovered (-1, as after the mouse leaves), tb.Text keeps the value init put
        ' there.
        If hov > -1 Then
            tb.Text = items(hov)
        End If
        Visible = False
    End Sub

    Private Sub comboc_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        ' The text box's Leave takes the chosen item (sheet.textboxGotEnter); under mono hiding it
        ' alone does not move the focus, so the focus is moved first.
        unfocusTxt()
        tb.Visible = False
    End Sub

    Private Sub comboc_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        If hov = -1 Then Exit Sub
        hov = -1
        Refresh()
    End Sub

    Private Sub comboc_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' The row index comes from the pointer's height, so rh 16 and Y 40 give row 2; repainting
        ' happens only on a change.
        Dim hn As Integer = e.Y \ rh
        If hn = hov Then Exit Sub
        hov = hn
        Refresh()
    End Sub

    Sub init(nm() As String, xv As Integer, y As Integer, value As String)
        Parent = globals.sheet
        hov = -1

        Dim mx, i As Integer

        ' Names are appended and init never empties items, so a second call lists both sets and
        ' sizes for both.
        For i = 0 To nm.Length - 1
            items.Add(nm(i))
            mx = Math.Max(mx, vpwidget.globals.extd.MeasureString(items(i), vplib.Globals.bfont).Width)
        Next
        Width = mx
        Height = rh * items.Count
        Left = Math.Min(xv, sheet.Width - Width)
        ' Opens below the row at y, or above y when it would run past the sheet's bottom; Left is
        ' pulled in so the right edge stays on the sheet.
        Top = If(y + Height > sheet.Height, y - Height, y + rh)

        tb.Text = value
        Visible = True
    End Sub

    Private Sub comboc_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        If Not Visible Then Exit Sub
        With e.Graphics
            Dim i, v As Integer
            For i = 0 To items.Count - 1
                If hov = i Then
                    .FillRectangle(Brushes.Red, 0, v, Width, rh)
                End If


                .DrawString(items(i), vplib.Globals.bfont, Brushes.Black, 0, v)
                v += rh
            Next
        End With
    End Sub

    Sub New()
        BackColor = Color.Yellow
        ' Each row is one line of vplib.Globals.bfont high, which sizes both the hit test and the
        ' painting.
        rh = vplib.Globals.bfont.Height
        Visible = False
    End Sub
End Class
