Namespace vplib
    ''' <summary>
    ''' The terminal: shows the text the device sent to terminal 0 and, while it has the keyboard
    ''' (startctrl .. endctrl), sends what the user types to the device.
    ''' </summary>
    Public Class texted
        Inherits Control

        Private area As Rectangle
        Private shown As String = ""
        ' received text before this place was cleared away, in the stream of that time (each run has its own)
        Private start As Integer
        Private stream As Object
        Private active As Boolean = True

        Public Sub New(ByVal f As Font)
            Font = If(f, SystemFonts.DefaultFont)
            BackColor = Color.White
            ForeColor = Color.Black
            DoubleBuffered = True
            SetStyle(ControlStyles.Selectable, True)
        End Sub

        Private Function received() As String
            Dim s As String = Nothing
            Try
                s = vpwidget.globals.extd.getterminal(0)
            Catch
            End Try
            Return If(s, "")
        End Function

        Public Sub init()
            active = True
            shown = ""
            start = 0
        End Sub

        ''' <summary>
        ''' empties the terminal; redraws it when b.
        ''' </summary>
        Public Overloads Sub clear(ByVal b As Boolean)
            start = received().Length
            stream = vpwidget.globals.d.com
            shown = ""
            If b Then Invalidate()
        End Sub

        Public Sub copy()
            If shown > "" Then Clipboard.SetText(shown)
        End Sub

        ''' <summary>
        ''' sends the clipboard text to the device.
        ''' </summary>
        Public Sub paste()
            If Not Clipboard.ContainsText() Then Return
            For Each c As Char In Clipboard.GetText()
                vpwidget.globals.extd.sendterm(AscW(c), True)
            Next
        End Sub

        Public Sub deactivate()
            active = False
            endctrl()
        End Sub

        ''' <summary>
        ''' takes newly received text; True when there is some.
        ''' </summary>
        Public Function doupd() As Boolean
            If Not active Then Return False
            Dim s As String = received()
            If s.Length < start OrElse stream IsNot vpwidget.globals.d.com Then start = 0
            Dim n As String = s.Substring(start)
            If n = shown Then Return False
            shown = n
            If Visible Then Invalidate()
            Return True
        End Function

        Public Sub rect(ByVal r As Rectangle)
            area = r
        End Sub

        ''' <summary>
        ''' draws the last lines that fit into the area.
        ''' </summary>
        Public Sub draw(ByVal g As Graphics)
            drawin(g, area)
        End Sub

        Private Sub drawin(ByVal g As Graphics, ByVal r As Rectangle)
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            Using b As New SolidBrush(BackColor)
                g.FillRectangle(b, r)
            End Using
            Dim lines As String() = shown.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(vbLf(0))
            Dim h As Integer = Font.Height
            Dim n As Integer = Math.Max(1, r.Height \ h)
            Dim first As Integer = Math.Max(0, lines.Length - n)
            Dim y As Integer = r.Y
            Using b As New SolidBrush(ForeColor)
                For i As Integer = first To lines.Length - 1
                    ' no character is narrower than a pixel: the rest of a long line lies past the right edge
                    g.DrawString(Strings.Left(lines(i), r.Width), Font, b, r.X, y)
                    y += h
                Next
            End Using
        End Sub

        ''' <summary>
        ''' the terminal takes the keyboard.
        ''' </summary>
        Public Sub startctrl()
            active = True
            Bounds = area
            Visible = True
        End Sub

        Public Sub endctrl()
            Visible = False
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            drawin(e.Graphics, ClientRectangle)
        End Sub

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            vpwidget.globals.extd.sendterm(AscW(e.KeyChar), True)
            e.Handled = True
        End Sub

        Protected Overrides Function IsInputKey(ByVal keyData As Keys) As Boolean
            Return True
        End Function
        Protected Overrides Function IsInputChar(ByVal charCode As Char) As Boolean
            Return True
        End Function
    End Class
End Namespace
