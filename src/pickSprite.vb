' Edits a small four-colour sprite in a dialog and stores it as a ".sprite" file in the media
' folder. The picture lives in pxx, a row-major array of 2-bit colour indexes whose width is kept
' a multiple of 8. Mouse handlers set cells to the colour picked on the palette strip, and dopaint
' draws them. On load, the form's name becomes the file name and any existing file is read. OK
' writes the file only when edited is set, then passes the name to the visualParam held in Tag.
Imports System.IO, System.Drawing, System.Drawing.Imaging
Imports vpwidget
Imports vpwidget.globals
Imports vpwidget.MessageBox2
Imports vplib.Globals

Public Class pickSprite
    Implements hform

    ''' <summary>
    ''' Indexed by pixel value 0 to 3, so the stored 2-bit value picks the brush directly.
    ''' </summary>
    Public Shared brs() As Brush = {Brushes.White, Brushes.Red, Brushes.Green, Brushes.Blue}

    Public Event hclose() Implements hform.hclose
    ''' <summary>
    ''' edited is set by drawing, clearing or a successful read, and decides whether OK writes the
    ''' file.
    ''' </summary>
    Dim mp As param, edited As Boolean
    Dim selcolor As Byte = 1
    ''' <summary>
    ''' Written as the third and fourth header bytes by didsave.
    ''' </summary>
    Dim xo, yo As Integer

    Sub close() Implements hform.close
        MyBase.Close() : RaiseEvent hclose()
    End Sub

    Sub load() Implements hform.load
        pickSprite_Load(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' The sprite being edited; pixel (x, y) is at pix(y * sx + x).
    ''' </summary>
    Dim pxx As px

    Private Sub pickSprite_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        updatesize(8, 8, pxx)
        finishsize(pxx)
        filen.Text = Me.Name
        ' Starts from a blank 8x8 picture, so a name with no file yet leaves edited False.
        edited = didread(filen.Text)
        pic.Refresh()
    End Sub

    Private Sub colorC_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles colorC.MouseUp
        If e.Y < 0 Or e.Y >= colorC.Height Then Exit Sub
        ' Splits the strip into four equal bands, e.g. height 100 and Y 60 gives 240 \ 100 = 2,
        ' green.
        selcolor = CByte(e.Y * 4 \ colorC.Height)
        colorC.Refresh()
    End Sub
    Private Sub colorC_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles colorC.Paint
        Try
            With e.Graphics
                ' The black fill behind the selected band shows as a 3 pixel frame around its
                ' inset colour rectangle.
                .FillRectangle(Brushes.Black, 0, colorC.Height * selcolor \ 4, colorC.Width - 1, colorC.Height \ 4)
                For i As Integer = 0 To 3
                    .FillRectangle(brs(i), 3, colorC.Height * i \ 4 + 3, colorC.Width - 7, colorC.Height \ 4 - 7)
                Next
            End With
        Catch ex As Exception
            Tracer(ex.Message, 0)
        End Try
    End Sub

    Private Sub filen_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles filen.KeyDown, wt.KeyDown, ht.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            ' Enter moves focus on as Tab does, which fires the Leave handlers that apply the
            ' typed size or name.
            SendKeys.Send("{tab}")
        End If
    End Sub

    Private Sub sChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles wt.Leave, ht.Leave
        Dim nx As Integer = CInt(vali(wt.Text))
        Dim ny As Integer = CInt(vali(ht.Text))
        ' updatesize reallocates pix without Preserve, so a size change starts again from an
        ' all-colour-0 picture.
        updatesize(nx, ny, pxx)
        finishsize(pxx)
    End Sub

    Private Sub filen_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles filen.Leave
        ' A file that was read counts as edited, so OK writes it back to the media folder; a name
        ' with no file yet keeps what was drawn.
        edited = didread(filen.Text) OrElse edited
        pic.Refresh()
    End Sub

    '*************** reading and saving

    Private Function didsave(ByVal f As String) As Boolean
        Try
            Using f2 As New BinaryWriter(New FileStream(pcmb({mediadir, f}) & ".sprite", FileMode.Create))
                ' Header is four bytes: width in units of 8, height, then xo and yo.
                f2.Write(CByte(pxx.sx \ 8))
                f2.Write(CByte(pxx.sy))
                f2.Write(CByte(xo))
                f2.Write(CByte(yo))
                Dim i, j As Integer
                For i = 0 To pxx.sy * pxx.sx - 1 Step 8
                    Dim val As UShort = 0
                    For j = 0 To 7
                        ' Packs 8 pixels into 16 bits with the first pixel in the top two bits,
                        ' e.g. 1,0,0,0,0,0,0,3 gives 16384 + 3 = 16387. Since sx is a multiple of
                        ' 8, a group never crosses a row.
                        val = CType(val * 4 + pxx.pix(i + j), UShort)
                    Next
                    f2.Write(val)
                Next
            End Using
            Return True
        Catch ex As Exception
            ' Returning False keeps the dialog open, because OK exits before closing.
            MessageBox2.Show("Problem saving file:" & f) : Return False
        End Try
    End Function

    Private Function didread(ByVal f As String) As Boolean
        Return didread(f, pxx)
    End Function

    Public Shared Function didread(ByVal f As String, ByRef px2 As px) As Boolean
        Try
            Dim fn As String = pcmb({mediadir, f}) & ".sprite"
            ' A missing file returns False with no message, leaving px2 as it was.
            If Not File.Exists(fn) Then Return False
            Using f2 As New BinaryReader(New FileStream(fn, FileMode.Open, FileAccess.Read))
                Dim vx, vy As Integer, offx, offy As Integer
                vx = f2.ReadByte * 8 : vy = f2.ReadByte
                offx = f2.ReadByte : offy = f2.ReadByte
                ' The header size goes through the same limits as typed sizes, so an out-of-range
                ' header becomes 8x8 and that many words are read.
                updatesize(vx, vy, px2)
                Dim i, j As Integer, val As UShort
                For i = 0 To px2.sx * px2.sy - 1 Step 8
                    val = f2.ReadUInt16
                    ' Unpacks in reverse of didsave: the low two bits belong to the last pixel of
                    ' the group.
                    For j = 7 To 0 Step -1
                        px2.pix(i + j) = CByte(val And 3)
                        val >>= 2
                    Next
                Next
                f2.Close()
            End Using
        Catch ex As Exception
            MessageBox2.Show("Problem reading file:" & f) : Return False
        End Try
        Return True
    End Function

    Private Sub finishsize(ByVal p2 As px)
        wt.Text = p2.sx.ToString
        ht.Text = p2.sy.ToString
        pic.Refresh()
    End Sub

    '******************** pic
    Structure px
        Dim pix() As Byte
        Dim sx, sy As Integer
    End Structure

    Shared Sub updatesize(ByVal nx As Integer, ByVal ny As Integer, ByRef p2 As px, Optional ByVal dor As Boolean = False)
        ' Widths outside 8 to 100, or heights outside 0 to 100, fall back to 8x8. Width is then
        ' rounded down to a multiple of 8, e.g. 20 by 5 becomes 16 by 5.
        If nx < 8 Or nx > 100 Or ny < 0 Or ny > 100 Then nx = 8 : ny = 8
        nx = (nx \ 8) * 8
        ' ReDim gives nx * ny + 1 elements, because the bound is the upper index.
        p2.sx = nx : p2.sy = ny : ReDim p2.pix(nx * ny)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Dim fn As String = filen.Text
            If edited AndAlso Not didsave(fn) Then Exit Sub
            CType(Me.Tag, visualParam).newvalue(fn)
            Me.DialogResult = Windows.Forms.DialogResult.OK : close()
        Catch ex As Exception
            handleParam(ex, "sprite")
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel : close()
    End Sub

    Private Sub clearB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clearB.Click
        ' Resets every pixel to 0, drawn white.
        Array.Clear(pxx.pix, 0, pxx.sx * pxx.sy)
        edited = True : pic.Refresh()
    End Sub

    Private Sub browseB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles browseB.Click
        'Find a file to use as a new sprite picture
        Dim fna As String = ""
        Dim fn As String = getFile(fna, pcmb({mediadir, filen.Text}) & ".sprite", "Sprite File (*.sprite)|*.sprite|All Files(*.*)|*.*", True)
        If fn = "" Then Exit Sub
        ' A ".spin" file is passed to doconvert with the extension removed. The doubled braces
        ' leave a literal {0} in each pattern, e.g. "dir/{0}.spin". If doconvert returns True, no
        ' sprite is loaded.
        If fn.EndsWith(".spin") Then
            fn = fn.Substring(0, fn.Length - 5)
            If files.doconvert(fn, String.Format("{0}/{{0}}.spin", curTab.dir), String.Format("{0}/{{0}}.sprite", mediadir)) Then Return
        End If

        filen.Text = Path.GetFileNameWithoutExtension(fn)
        ' The result is not kept, so edited is unchanged here.
        didread(filen.Text)
        pic.Refresh()
    End Sub

    '******************** picture
    Private Sub pic_MouseMv(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic.MouseUp
        ' A button release sets the cell under the pointer.
        dopt(e.X, e.Y)
    End Sub

    Private Sub dopt(ByVal cx As Integer, ByVal cy As Integer)
        ' Each cell is 8 screen pixels, e.g. (20, 35) gives cell (2, 4). Points outside the grid
        ' are ignored.
        cx \= 8 : cy \= 8
        If cx < 0 Or cx >= pxx.sx Or cy < 0 Or cy >= pxx.sy Then Exit Sub
        pxx.pix(cy * pxx.sx + cx) = selcolor
        pic.Refresh() : edited = True
    End Sub

    Private Sub pic_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pic.MouseMove
        ' Dragging with the left button paints continuously.
        If e.Button = Windows.Forms.MouseButtons.Left Then dopt(e.X, e.Y)
    End Sub

    Private Sub pic_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pic.Paint
        With e.Graphics
            ' Red frame around the whole 8-pixel-per-cell grid.
            .DrawRectangle(Pens.Red, 0, 0, pxx.sx * 8, pxx.sy * 8)
            dopaint(e.Graphics, pxx, 0, 0, False)
        End With
        e.Dispose()
    End Sub

    Public Shared Sub dopaint(ByVal g As Graphics, ByVal pxx As px, ByVal xo As Integer, ByVal yo As Integer, ByVal blk As Boolean)
        Dim sx, sy As Double, wx, wy As Integer
        ' blk fits the sprite into about 30x30. With a 16x8 sprite, steps are 1.875 and 3.75, and
        ' each cell is filled 3 by 5 wide, one more than the rounded step, so no gaps appear.
        If blk Then
            sx = 30 / pxx.sx : sy = 30 / pxx.sy
            wx = CInt(sx + 1) : wy = CInt(sy + 1)
        Else
            ' An 8 pixel step with 7 pixel cells leaves a 1 pixel gap as grid lines.
            sx = 8 : sy = 8 : wx = 7 : wy = 7
        End If
        For i As Integer = 0 To pxx.sx - 1
            For j As Integer = 0 To pxx.sy - 1
                g.FillRectangle(brs(pxx.pix(j * pxx.sx + i)), CInt(xo + i * sx), CInt(yo + j * sy), wx, wy)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Does nothing when asked for focus.
    ''' </summary>
    Sub focus() Implements hform.focus
    End Sub
End Class
