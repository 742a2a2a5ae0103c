' Implements a color editor in two classes: uiColor is a picker form with eight named-color
' buttons, three red/green/blue scroll bars, a text box and a swatch, and gpColor is a parameter
' that draws a 19x19 swatch and opens uiColor as its editor. The form's Tag must hold the gpColor,
' because each edit pushes text to it through newvalue. The text format depends on the dialect
' name: "Aseba" uses "R,G,B" and any other uses one packed number. The shared function decode
' turns that text into a Color and returns the text it accepted.
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports vpwidget
Imports System.Text.RegularExpressions

Public Class uiColor
    Implements hform
    Public Event hclose() Implements hform.hclose
    Public Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub
    Public Sub load() Implements hform.load
        uiColor_Load(Nothing, Nothing)
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        close()
    End Sub

    ''' <summary>
    ''' Set while finish rewrites colorT, so colorChanged returns early instead of decoding the text
    ''' that finish just wrote.
    ''' </summary>
    Dim bus As Boolean
    Dim c As Color = Color.Black

    Private Sub staff_Paint2(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles swatchP.Paint
        e.Graphics.FillRectangle(New SolidBrush(c), 0, 0, swatchP.Width, swatchP.Height)
    End Sub


    Private Sub colorChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles colorT.TextChanged
        If bus Then Return
        ' decode hands the color back through its ByRef argument; the text it returns is dropped,
        ' so the box keeps exactly what was typed.
        uiColor.decode(c, colorT.Text)
        swatchP.Refresh()
        CType(Tag, gpColor).newvalue(colorT.Text)
    End Sub

    Private Sub B_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        c = Color.FromName(CStr(CType(sender, Button).Tag))
        finish()
    End Sub

    ''' <summary>
    ''' Button and scroll-bar edits first set c, then call this to bring the swatch, the bars and
    ''' the text box into line with it.
    ''' </summary>
    Private Sub finish()
        bus = True
        swatchP.Refresh()
        CType(Tag, gpColor).newvalue(colorT.Text)
        HScrollBar1.Value = c.R
        HScrollBar2.Value = c.G
        HScrollBar3.Value = c.B
        If vpwidget.globals.d.name = "Aseba" Then
            colorT.Text = String.Format("{0},{1},{2}", c.R, c.G, c.B)
        Else
            ' Packs the color as one number, so (255,128,0) gives (255*256+128)*256+0 = 16744448.
            colorT.Text = ((c.R * 256 + c.G) * 256 + c.B).ToString
        End If
        CType(Tag, gpColor).newvalue(colorT.Text)
        bus = False
    End Sub

    Private Sub uiColor_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim b As Button
        Dim x As Integer = 90
        Dim colorName As String
        ' Places the buttons 20 pixels apart from x = 90 in the scroll bars' parent; each Tag
        ' keeps the color name that B_Click reads back.
        For Each colorName In "red green blue yellow purple brown black white".Split
            b = New Button
            b.Location = New Point(x, 25)
            b.Width = 20
            b.BackColor = Color.FromName(colorName)
            b.Tag = colorName
            AddHandler b.Click, AddressOf B_Click
            x += b.Width
            HScrollBar1.Parent.Controls.Add(b)
        Next

        ' Seeds c and the text from the form's Name before finish syncs the other controls.
        colorT.Text = decode(c, Name)
        finish()
    End Sub

    Private Sub HScrollBar1_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles HScrollBar1.Scroll, HScrollBar2.Scroll, HScrollBar3.Scroll
        ' Alpha is fixed at 255, so the color stays opaque.
        c = Color.FromArgb(255, HScrollBar1.Value, HScrollBar2.Value, HScrollBar3.Value)
        finish()
    End Sub
    Public Shared Function decode(ByRef c As Color, ByVal t As String) As String
        If vpwidget.globals.d.name = "Aseba" Then
            Dim m As Match
            ' The pattern is not anchored, so the first three comma-separated digit runs anywhere
            ' in the text are used, and the text is returned unchanged.
            m = Regex.Match(t, "(\d+),(\d+),(\d+)")
            If Not m.Success Then
                c = Color.Black
                t = "0,0,0"
            Else
                c = Color.FromArgb(vpwidget.globals.vali(m.Groups(1).Value), vpwidget.globals.vali(m.Groups(2).Value), vpwidget.globals.vali(m.Groups(3).Value))
            End If
            Return t
        Else
            Dim n As Integer = vpwidget.globals.vali(t) And &HFFFFFF
            ' The number packs red, green and blue as (R*256+G)*256+B, so 16711680 gives
            ' (255,0,0). Only its low 24 bits are read, so each part stays in 0..255, a negative
            ' number too.
            c = Color.FromArgb((n \ 65536) Mod 256, (n \ 256) Mod 256, n Mod 256)
            ' Returns text rebuilt from the masked color rather than the input, so the stored
            ' value is always the packed 24-bit number.
            Return ((c.R * 256 + c.G) * 256 + c.B).ToString
        End If
    End Function

    Public Sub focus() Implements hform.focus

    End Sub
End Class

Public Class gpColor
    Inherits visualParam
    ''' <summary>
    ''' The parameter's own color, set by setvalue and read by draw; it is separate from the form's
    ''' field of the same name.
    ''' </summary>
    Dim c As Color = Color.Black
    Public Overrides Sub getcode(ByRef c As String, ByRef rval As String)
        ' The generated code is just the stored value text; the c argument is not used.
        rval = value
    End Sub
    Public Overrides Function liveEdit() As Boolean
        Return True
    End Function
    Public Overrides Function createMyForm() As hform
        Return New uiColor()
    End Function
    Public Overrides Sub draw(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        g.FillRectangle(New SolidBrush(c), x, y, 19, 19)
        g.DrawRectangle(Pens.Yellow, x, y, 19, 19)
    End Sub
    Public Overrides Sub setvalue(ByVal newvalue As String)
        value = uiColor.decode(c, newvalue)
    End Sub
    Public Overrides Sub measure()
        ' Matches the 19x19 swatch that draw paints.
        size.Width = 19
        size.Height = 19
    End Sub
End Class
