' Provides a pixel editor for monochrome sprites that are stored as text made of hex bytes. The
' nested pxc class holds the bitmap, either 84×48 for a background or 16×16 for a sprite, and
' converts it to and from that text, where each byte is a vertical strip of 8 pixels. The form
' shows the bitmap magnified siz times. MouseDown takes the tool from rmode, MouseMove plots
' pixels or tracks a shape's end point, and MouseUp scales both points down to bitmap pixels and
' draws the shape. OK writes the text back through the gpSprite2 in Tag, and Cancel reloads mpx
' from that object's stored value.
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Keys
Imports System.Drawing
Imports System.Windows.Forms
Imports vpwidget

Public Class pickSprite2
    Implements vpwidget.hform
    ''' <summary>
    ''' xs and ys hold the highest valid x and y index, not the size, so the bitmap is (xs+1)×(ys+1)
    ''' and every loop runs 0 To xs and 0 To ys inclusive.
    ''' </summary>
    Public Class pxc
        Public bmp As New Bitmap(84, 48)
        Public xs As Integer = 83
        Public ys As Integer = 47
        Public Sub New()
            clear()
        End Sub
 
        Public Sub clear()
            Dim y, x As Integer
            For y = 0 To ys
                For x = 0 To xs
                    bmp.SetPixel(x, y, Color.White)
                Next
            Next
        End Sub
        ''' <summary>
        ''' Background mode is recognised only by xs being 83; the 16×16 sprite size gives 15.
        ''' </summary>
        Public Function isbgnd() As Boolean
            Return xs = 83
        End Function
       
        Public Sub setbgnd(ByVal value As Boolean)
            If value Then
                xs = 83
                ys = 47
            Else
                xs = 15
                ys = 15
            End If
            ' The bitmap is replaced and cleared only when the width changes, so setting the mode
            ' it already has keeps the current pixels.
            If bmp.Width <> xs + 1 Then
                bmp = New Bitmap(xs + 1, ys + 1)
                clear()
            End If
        End Sub
        ''' <summary>
        ''' Only black pixels are set here, never white, so unless the bitmap was just recreated it
        ''' must be cleared first or old pixels stay mixed in; Cancel clears before calling this.
        ''' Only lines whose trimmed text starts with "0x" are scanned, and a token that fails to
        ''' parse is skipped without advancing c.
        ''' </summary>
        Public Sub read(ByVal t As String, ByVal bgnd As Boolean)
            setbgnd(bgnd)
            ' 505 slots cover the background's 6 pages of 84 bytes (504) and the sprite's 2 pages
            ' of 16 (32); an extra token indexes past the end, and the Catch swallows it.
            Dim b(504) As Byte
            Dim s As String()
            Dim c As Integer

            s = t.Split(vbCr)
            For i As Integer = 0 To s.Length - 1
                If s(i).Trim.StartsWith("0x") Then
                    For Each k As String In split(s(i), ",")
                        Try
                            Dim st As String
                            st = k.Trim
                            If st > "" Then
                                st = st.Substring(2)
                                b(c) = Byte.Parse(st, System.Globalization.NumberStyles.HexNumber)
                                c += 1
                            End If
                        Catch ex As Exception
                            ex = ex
                        End Try
                    Next

                End If
            Next
            ' Byte (j\8)*(xs+1)+i holds column i of the 8-pixel page starting at row j, with bit 0
            ' at the top. For example, background pixel (5,10) is in page 1, byte 84+5=89, bit 2.
            For j As Integer = 0 To ys Step 8
                For i As Integer = 0 To xs
                    Dim a As Integer
                    a = b((j \ 8) * (xs + 1) + i)
                    For bit As Integer = 0 To 7
                        If (a And (1 << bit)) > 0 Then
                            bmp.SetPixel(i, j + bit, Color.Black)
                        End If
                    Next
                Next
            Next
        End Sub
        ''' <summary>
        ''' Inverse of read, using the same page and bit order. A pixel counts as set when its red
        ''' value is 0, so black is set and white is clear. A line break follows every 16th byte,
        ''' and the text ends with ", ".
        ''' </summary>
        Public Function str() As String
            Dim c As Integer
            Dim s As String
            Dim c3 As Integer
            For j As Integer = 0 To ys Step 8
                For i As Integer = 0 To xs
                    c = 0
                    For b As Integer = 0 To 7
                        Dim p As Color
                        p = bmp.GetPixel(i, j + b)
                        If p.R = 0 Then
                            c += (1 << b)
                        End If
                    Next
                    s += String.Format("0x{0:X2}, ", c)
                    If c3 Mod 16 = 15 Then
                        s += vbCr
                    End If
                    c3 += 1
                Next
            Next
            Return s
        End Function
    End Class


    Public Event hclose() Implements vpwidget.hform.hclose
    Private mp As param
    Private selcolor As Byte = 1
    Private xo, yo As Integer
    Private mpx As pxc
    ''' <summary>
    ''' rmode is the tool picked with the radio buttons; dmode is set to it only while a drag is
    ''' active and is nada otherwise.
    ''' </summary>
    Private rmode As Integer
    Private dmode As Integer = 0
    Private stpt As Point = New Point
    Private endpt As New Point
    ''' <summary>
    ''' Screen pixels per bitmap pixel, used both to scale the view and to map mouse positions back
    ''' to the bitmap.
    ''' </summary>
    Private Const siz As Integer = 5
    Private dashb As Pen

    ''' <summary>
    ''' The integer values, from nada=0 to dfilledc=7, must match the Tag values of the tool radio
    ''' buttons, because rmode is parsed from those Tags and compared against this enum.
    ''' </summary>
    Public Enum dmodee
        nada
        draw
        derase
        dlines
        drect
        dfilled
        dcirc
        dfilledc

    End Enum
    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements vpwidget.hform.load
        pickSprite_Load(Nothing, Nothing)
    End Sub
    Private Sub pickSprite_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mpx = CType(Tag, gpSprite2).v
        ' Starts with freehand drawing (draw = 1) until a tool button changes rmode.
        rmode = 1

        pic.Refresh()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            CType(Me.Tag, gpSprite2).newvalue(mpx.str)
            close()
        Catch ex As Exception
            handleParam(ex, "sprite")
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        mpx.clear()
        ' Rebuilds mpx from the text value held by gpSprite2 while keeping its current size mode,
        ' so edits made in the dialog are dropped.
        mpx.read(CType(Tag, gpSprite2).value, mpx.isbgnd)
        close()
    End Sub

    Private Sub clearB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clearB.Click
        mpx.clear()
        pic.Refresh()
    End Sub

   
    ''' <summary>
    ''' Leaving the picture ends the drag as if the button were released; MouseUp never reads e, so
    ''' passing Nothing is fine.
    ''' </summary>
    Private Sub pic_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles pic.MouseLeave
        pic_MouseUp(sender, Nothing)
    End Sub

    Private Sub pic_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic.MouseDown
        stpt = e.Location
        dmode = rmode
        ' Plots the first pixel at the click point itself, before any movement.
        pic_MouseMove(sender, e)
    End Sub

    ''' <summary>
    ''' The points are still in screen coordinates and are divided by siz here. For example, with
    ''' siz 5, a drag from (10,10) to (40,25) becomes (2,2) to (8,5), giving a rectangle at (2,2) of
    ''' width 6 and height 3. cmode 0 draws black and 1 draws white.
    ''' </summary>
    Private Sub pic_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic.MouseUp
        stpt.X = stpt.X \ siz
        stpt.Y = stpt.Y \ siz
        endpt.X = endpt.X \ siz
        endpt.Y = endpt.Y \ siz
        Using g As Graphics = Graphics.FromImage(mpx.bmp)
            Select Case dmode
                Case dmodee.dlines
                    g.DrawLine(If(cmode = 0, Pens.Black, Pens.White), stpt, endpt)
                Case dmodee.dfilled
                    g.FillRectangle(If(cmode = 0, Brushes.Black, Brushes.White), Math.Min(stpt.X, endpt.X), Math.Min(stpt.Y, endpt.Y), Math.Abs(endpt.X - stpt.X), Math.Abs(endpt.Y - stpt.Y))
                Case dmodee.drect
                    g.DrawRectangle(If(cmode = 0, Pens.Black, Pens.White), Math.Min(stpt.X, endpt.X), Math.Min(stpt.Y, endpt.Y), Math.Abs(endpt.X - stpt.X), Math.Abs(endpt.Y - stpt.Y))
                Case dmodee.dfilledc
                    g.FillEllipse(If(cmode = 0, Brushes.Black, Brushes.White), Math.Min(stpt.X, endpt.X), Math.Min(stpt.Y, endpt.Y), Math.Abs(endpt.X - stpt.X), Math.Abs(endpt.Y - stpt.Y))
                Case dmodee.dcirc
                    g.DrawEllipse(If(cmode = 0, Pens.Black, Pens.White), Math.Min(stpt.X, endpt.X), Math.Min(stpt.Y, endpt.Y), Math.Abs(endpt.X - stpt.X), Math.Abs(endpt.Y - stpt.Y))

            End Select
        End Using
        ' Returning to nada makes later moves exit early and stops the preview outline.
        dmode = dmodee.nada
        pic.Refresh()
    End Sub
    Private Sub pic_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic.MouseMove
        Select Case dmode
            Case dmodee.nada
                Exit Sub
            Case dmodee.draw
                dopt(e.Location)
            Case dmodee.derase
                ' Erase temporarily flips cmode so that dopt paints the opposite colour, then
                ' restores it.
                cmode = 1 - cmode
                dopt(e.Location)
                cmode = 1 - cmode
            Case dmodee.dlines, dmodee.drect, dmodee.dfilled, dmodee.dcirc, dmodee.dfilledc
                endpt = e.Location
            Case Else
                Exit Sub
        End Select
        pic.Refresh()
    End Sub

    Private Sub dopt(ByVal p As Point)
        Dim x As Integer = p.X \ siz
        Dim y As Integer = p.Y \ siz

        ' Positions outside the bitmap, such as a drag past the edge, are ignored instead of
        ' passed to SetPixel.
        If x < 0 Or x > mpx.xs Or y < 0 Or y > mpx.ys Then
            Exit Sub
        End If
        mpx.bmp.SetPixel(x, y, If(cmode = 0, Color.Black, Color.White))
    End Sub
    Private Sub pic_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic.Paint
        Dim g As Graphics = e.Graphics
        ' Nearest-neighbour sampling with a half-pixel offset shows each bitmap pixel as a sharp
        ' siz×siz square.
        g.PixelOffsetMode = PixelOffsetMode.Half
        g.InterpolationMode = InterpolationMode.NearestNeighbor
        g.DrawImage(mpx.bmp, New Rectangle(0, 0, mpx.bmp.Width * siz, mpx.bmp.Height * siz))
        ' The preview uses the raw screen points with the dotted pen, and filled shapes preview as
        ' outlines only.
        Select Case dmode
            Case dmodee.dlines
                g.DrawLine(dashb, stpt, endpt)
            Case dmodee.drect, dmodee.dfilled
                g.DrawRectangle(dashb, New Rectangle(Math.Min(stpt.X, endpt.X), Math.Min(stpt.Y, endpt.Y), Math.Abs(endpt.X - stpt.X), Math.Abs(endpt.Y - stpt.Y)))
            Case dmodee.dcirc, dmodee.dfilledc
                g.DrawEllipse(dashb, New Rectangle(Math.Min(stpt.X, endpt.X), Math.Min(stpt.Y, endpt.Y), Math.Abs(endpt.X - stpt.X), Math.Abs(endpt.Y - stpt.Y)))
        End Select
        e.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a sprite at (xo,yo). A background is drawn at its native size, and a 16×16 sprite is
    ''' drawn stretched to 32×32.
    ''' </summary>
    Public Shared Sub dopaint(ByVal g As Graphics, ByVal px As pxc, ByVal xo As Integer, ByVal yo As Integer)

        If px.isbgnd Then
            g.DrawImage(px.bmp, xo, yo)
        Else
            g.DrawImage(px.bmp, xo, yo, 32, 32)
        End If
    End Sub

    
    Private Sub RadioButton3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton3.CheckedChanged, RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton9.CheckedChanged, RadioButton8.CheckedChanged, RadioButton5.CheckedChanged, RadioButton4.CheckedChanged
        rmode = CInt(CType(sender, RadioButton).Tag)
    End Sub

  
    Public Sub New()
        InitializeComponent()
        dashb = New Pen(Color.Black, 1)
        dashb.DashStyle = Drawing2D.DashStyle.Dot
    End Sub

    ''' <summary>
    ''' Drawing colour: 0 is black and 1 is white, set from the Tag of the colour radio buttons.
    ''' </summary>
    Private cmode As Integer


    Private Sub RadioButton6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioButton7.CheckedChanged, RadioButton6.CheckedChanged
        cmode = CInt(CType(sender, RadioButton).Tag)
    End Sub

    Public Sub focus() Implements vpwidget.hform.focus

    End Sub
End Class
