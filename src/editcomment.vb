' Edits one comment string in one of three forms chosen by tab: plain text, a character-grid
' schematic with a caption, or a picture reference with a caption. init parses the stored string
' into the matching tab, and gettxt writes the selected tab back out with CR-only line breaks. The
' schematic tab keeps a shared tile array drawn on charB, and mouse drags, arrow-key line drawing
' and a free-text box all read and write it. switchtxt and charB_MouseDown copy the grid into and
' out of the text box, so whichever view was last active holds the content. readchars must run at
' load before any painting, because it sets the cell size and the line characters.
Imports System.Text.RegularExpressions
Imports vpwidget.globals

Public Class editcomment

    Private Enum tmode
        text
        schematic
        images
    End Enum
    ''' <summary>
    ''' Picture path as written into the pic tag; when chosen through addB it is relative to the
    ''' current tab's directory.
    ''' </summary>
    Dim picf As String
    ''' <summary>
    ''' Last column and row indexes that fit in charB, set by txtb_Resize; painting, switchtxt and
    ''' go all stop at them.
    ''' </summary>
    Dim sx, sy As Integer

    ''' <summary>
    ''' Returns the schematic text with trailing spaces and leading and trailing blank lines
    ''' removed, joined with CR. For example, lines "", "ab", "", "c", "" keep "ab", "", "c". It
    ''' calls switchtxt first so the text box reflects the grid.
    ''' </summary>
    Public Function getschematictxt() As String
        Dim l As New List(Of String)
        switchtxt()
        Dim min As Integer
        Dim i As Integer
        Dim have As Boolean
        For Each ln As String In split(txtb.Text.Replace(vbCrLF, vbLf), vbLf)
            ln = ln.TrimEnd
            If ln.TrimStart() > "" Then
                ' i counts the kept lines, so min ends as the index in l of the last non-blank
                ' line.
                min = i
                have = True
            ElseIf Not have Then
                Continue For
            End If
            i += 1
            l.Add(ln)
        Next
        If Not have Then Return ""
        ' Drops every kept line after the last non-blank one.
        l.RemoveRange(min + 1, l.Count - min - 1)
        Dim tmp As String
        tmp = joinc(l, vbCr)
        Return tmp
    End Function

    Private Sub addB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addB.Click
        Dim fn As String = vplib.Globals.getFile("All Files(*.*)|*.*", False)
        If fn = "" Then Return
        picf = vpwidget.globals.extd.GetRelativePath(curTab.dir, fn)
        Dim pct As Drawing.Image = vpwidget.globals.extd.getpic(picf, curTab.dir)
        pic.Image = pct
    End Sub

    ''' <summary>
    ''' Cell width and height in pixels; they stay zero until readchars measures the font, which is
    ''' why txtb_Resize returns early while DX is zero.
    ''' </summary>
    Dim DX As Single
    Dim dy As Single
    Dim cc() As Integer
    Private Sub txtb_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles charB.Resize
        If DX = 0 Then Return
        ' For example, a 400 pixel wide box with 10 pixel cells gives sx = 38, so columns 0 to 38
        ' are used.
        sx = charB.Width / DX - 2
        sy = charB.Height / dy - 2
    End Sub
    Public Sub init(ByVal t As String, ByVal dir As String)
        If t.StartsWith("<schematic") Then

            ' The caption is the non-greedy quoted text, and everything after the tag is grid text
            ' whose stored CR line ends become CRLF for the text box.
            Dim ma As Match = Regex.Match(t, "<schematic caption=\""(.*?)\"">")
            tabs.SelectedIndex = 1
            scaption.Text = ma.Groups(1).Value
            txtb.Text = t.Substring(ma.Length).Replace(vpwidget.globals.vbCr, vpwidget.globals.vbCrLF)
            txtb.Visible = True
        ElseIf t.StartsWith("<pic") Then
            tabs.SelectedIndex = 2
            ' The form with a size attribute is tried first and the plain form otherwise; either
            ' way, groups 1 and 2 hold the caption and the file.
            Dim m As Match = Regex.Match(t, "<pic caption=\""(.*)\"" file=\""(.*)\"" size=\""(\d+),(\d+)\"">")
            If m.Success Then
                'Doubt this ever happen
            Else
                m = Regex.Match(t, "<pic caption=\""(.*)\"" file=\""(.*)\"">")
            End If
            icaption.Text = m.Groups(1).Value
            picf = m.Groups(2).Value
            Dim pct As Drawing.Image = vpwidget.globals.extd.getpic(picf, curTab.dir)
            pic.Image = pct
        Else
            textb.Text = t.Replace(vpwidget.globals.vbCr, vpwidget.globals.vbCrLF)
        End If

    End Sub
    Public Function gettxt() As String
        Select Case tabs.SelectedIndex
            Case tmode.text
                ' Both CRLF and lone LF become CR, matching the CR line ends init expects.
                Return textb.Text.Replace(vbCrLF, vbCr).Replace(vbLf, vbCr)
            Case tmode.schematic
                Return String.Format("<schematic caption=""{0}"">{1}", scaption.Text, getschematictxt)
            Case tmode.images
                Return String.Format("<pic caption=""{0}"" file=""{1}"" size=""{2},{3}"">", icaption.Text, picf, 0, 0)
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Cell characters indexed by column and row: rows 0 and 1 hold the palette, rows from 2 hold
    ''' the drawing, and chr(0) is an empty cell.
    ''' </summary>
    Dim tile As Char(,)
    Dim dragc As Char
    Dim indrag As Boolean
    Dim fnt As Font

    ''' <summary>
    ''' Last pointer position over charB; hover is the cell under it and downp the cell where the
    ''' current drag began.
    ''' </summary>
    Dim mp As Point
    Dim hover, downp As Point

    Private Sub readchars()
        ' Each range is expanded code point by code point, filling row 0 columns 0 to 30 and then
        ' wrapping. The four ranges give 46 characters, ending at row 1 column 14.
        Dim kr As String() = "f017-f01f f07f-f08f f0a6-f0ae f0b4-f0be".Split
        Dim csing() As String = "00 02 3c 4b 24 1c 34 2c 2b 23 3b 33 18 14 10 0c".Split
        Dim i As Integer
        Dim x, y As Integer
        For Each s As String In kr
            Dim sa() As String = s.Split("-")
            For i = Convert.ToInt32(sa(0), 16) To Convert.ToInt32(sa(1), 16)
                tile(x, y) = chrw(i)
                x += 1
                If x > 30 Then x = 0 : y += 1
            Next
        Next
        ' These 16 characters continue row 1 at columns 15 to 30, so every linec entry below is
        ' taken from them.
        For Each s As String In csing
            Dim c As Char = chrw(Convert.ToInt32("25" & s, 16))
            tile(x, y) = c
            x += 1
        Next
        linec(0) = tile(16, 1)
        linec(1) = tile(15, 1)
        linec(2) = tile(27, 1)
        linec(3) = tile(29, 1)
        linec(4) = tile(30, 1)
        linec(5) = tile(28, 1)
        linec(6) = chr(0)

        Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
            ' Cell width is the typographic width of W plus 3 percent; cell height is the font
            ' height less one pixel.
            DX = 1.03 * g.MeasureString("W", fnt, New SizeF(50, 50), StringFormat.GenericTypographic).Width
        End Using
        dy = fnt.Height - 1

    End Sub
    Dim linep As Point
    ''' <summary>
    ''' Direction code of the previous arrow step as computed in go, or 0 when the next press should
    ''' simply move.
    ''' </summary>
    Dim lastl As Integer
    Dim linec As Char()

    ' The schematic grid: 100 by 100 cells below the two palette rows, in the schematic text box's
    ' font. The text box covers the grid from row 2, so the palette rows stay in view above it.
    Private Sub editcomment_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tile = New Char(101, 101) {}
        linec = New Char(6) {}
        fnt = txtb.Font
        readchars()
        ' Called once by hand so sx and sy exist before the first paint.
        txtb_Resize(Nothing, Nothing)
        txtb.Top = charB.Top + CInt(2 * dy)
        txtb.Height = charB.Height - CInt(2 * dy)
    End Sub

    ''' <summary>
    ''' Direction codes are x*2+y+3: left 1, up 2, down 4, right 5. A step in the same direction as
    ''' the last one, or with no pending direction, moves and draws nc. A change of direction
    ''' instead replaces the current cell with a linec entry and clears lastl, so the next press
    ''' moves.
    ''' </summary>
    Private Sub go(ByVal x As Integer, ByVal y As Integer, ByVal nc As Char)
        Dim inx As Integer = x * 2 + y + 3
        Dim ln As Char
        If lastl <> 0 And inx <> lastl Then

            Select Case lastl
                Case 5
                    ' For example, after moving right (lastl 5), pressing Up puts linec(2) at the
                    ' current cell, while pressing Left (y 0) puts linec(6) there and empties the
                    ' cell.
                    ln = linec(If(y = 0, 6, If(y < 0, 2, 3)))
                Case 1
                    ln = linec(If(y = 0, 6, If(y < 0, 5, 4)))
                Case 2
                    ln = linec(If(x = 0, 6, If(x < 0, 3, 4)))
                Case 4
                    ln = linec(If(x = 0, 6, If(x < 0, 2, 5)))
            End Select
            tile(linep.X, linep.Y) = ln
            charB.Refresh()
            lastl = 0
        Else
            linep.X = inrange(linep.X + x, 0, sx)
            ' Rows start at 2 so arrow drawing never overwrites the palette.
            linep.Y = inrange(linep.Y + y, 2, sy)
            tile(linep.X, linep.Y) = nc
            charB.Refresh()
            lastl = inx
        End If
        charB.Select()
    End Sub
    Private Sub Form1_KeyDown1(ByVal sender As Object, ByVal e As KeyEventArgs)
        If tabs.SelectedIndex = tmode.schematic Then
            If Not txtb.Visible Then
                Select Case e.KeyCode
                    Case Keys.Up
                        go(0, -1, linec(0))
                    Case Keys.Down
                        go(0, 1, linec(0))
                    Case Keys.Left
                        go(-1, 0, linec(1))
                    Case Keys.Right
                        go(1, 0, linec(1))
                End Select
                e.Handled = True

            ElseIf Char.IsLetterOrDigit(chrw(e.KeyValue)) And (e.KeyData And Keys.Control) <> Keys.Control Then
                txtb.SelectionLength = 1
            End If

        End If

    End Sub
    ''' <summary>
    ''' Renders grid rows 2 to sy into the text box, showing empty cells as spaces, but only when
    ''' the box is hidden; otherwise its text is kept as is.
    ''' </summary>
    Private Sub switchtxt()
        Dim ptr, start As Integer
        Dim ch As Char
        If Not txtb.Visible Then
            Dim sb As New System.Text.StringBuilder
            For y = 2 To sy
                If hover.Y = y Then
                    start = ptr + hover.X
                End If
                For x = 0 To sx
                    ch = tile(x, y)
                    sb.Append(If(ch = chrw(0), " "c, ch))
                Next
                ' Each row adds sx + 1 characters plus CRLF, so the next row starts sx + 3 later
                ' and start lands the caret on the hovered cell.
                ptr += sx + 3
                sb.Append(vbCrLF)
            Next
            txtb.Text = sb.ToString
            txtb.Visible = True
            txtb.SelectionStart = start
        End If
        txtb.Select()
    End Sub

    Private Sub charB_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles charB.MouseDown
        Try
            ' Before a drag, visible text-box content is copied back into the grid, at most 100
            ' lines of 100 characters, starting at row 2.
            If txtb.Visible Then
                lastl = 0
                Dim ta As String() = split(txtb.Text.Replace(vbCrLF, vbLf), vbLf)
                For y = 0 To Math.Min(ta.Length - 1, 99)
                    Dim s As String = ta(y)
                    For x = 0 To Math.Min(s.Length - 1, 99)
                        tile(x, y + 2) = s(x)
                    Next
                Next
                txtb.Visible = False
            End If
            downp = hover
            dragc = tile(hover.X, hover.Y)
            ' Palette cells keep their character, so dragging from rows 0 or 1 copies it while
            ' dragging from the grid moves it.
            If hover.Y > 1 Then tile(hover.X, hover.Y) = chr(0)
            ' ox and oy keep the offset between the cell origin and the pointer, so the dragged
            ' glyph follows at the spot where it was grabbed.
            ox = hover.X * DX - mp.X
            oy = hover.Y * dy - mp.Y
            indrag = True
        Catch ex As Exception
            ex = ex
        End Try

    End Sub

    Dim ox, oy As Integer

    Private Sub charB_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles charB.MouseLeave

        ' The drag ends without placing dragc anywhere.
        indrag = False
        charB.Refresh()
    End Sub

    Private Sub charB_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles charB.MouseUp
        Try
            findtile(mp, hover)
            Dim dropping As Boolean = indrag
            indrag = False
            ' A drop on the palette rows is discarded; a press and release on one cell puts the
            ' character back and opens the text box with the caret there.
            If dropping AndAlso hover.Y > 1 Then
                tile(hover.X, hover.Y) = dragc
                If hover.Equals(downp) Then switchtxt()
            End If
            ' Arrow drawing restarts from the clicked cell with no pending direction change.
            linep = hover
            lastl = 0
            charB.Select()
            charB.Refresh()
        Catch
        End Try

    End Sub

    Private Sub charB_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles charB.MouseMove
        mp = e.Location
        charB.Refresh()
    End Sub

    Private Sub findtile(ByVal p As Point, ByRef h As Point)
        ' Integer assignment rounds to the nearest cell after a fixed 6 and 8 pixel margin is
        ' taken off.
        h.X = (p.X - 6) / DX
        h.Y = (p.Y - 8) / dy
    End Sub

    Private Sub charB_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles charB.Paint
        Dim x, y As Single
        Dim xi, yi As Integer
        Try
            With e.Graphics
                .SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                ' Columns are drawn outer: x advances one cell width per column and y returns to
                ' the top.
                For xi = 0 To sx
                    For yi = 0 To sy
                        .DrawString(tile(xi, yi), fnt, Brushes.Black, x, y, StringFormat.GenericTypographic)
                        y += dy
                    Next
                    x += DX
                    y = 0
                Next

                ' The hovered cell gets a blue outline; during a drag the picked character is also
                ' drawn at the pointer plus the grab offset.
                If indrag Then
                    findtile(mp, hover)
                    .DrawRectangle(Pens.Blue, hover.X * DX, hover.Y * dy, DX, dy)
                    .DrawString(dragc, fnt, Brushes.Blue, mp.X + ox, mp.Y + oy, StringFormat.GenericTypographic)
                Else
                    findtile(mp, hover)
                    .DrawRectangle(Pens.Blue, hover.X * DX, hover.Y * dy, DX, dy)
                End If

            End With
        Catch
        End Try
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim ctl As Control = Me.ActiveControl
        If tabs.SelectedIndex = tmode.schematic Then
            ' Walks nested containers down to the focused control so that a TextBox inside a panel
            ' is recognised.
            Do While ctl IsNot Nothing AndAlso ctl.GetType.IsSubclassOf(GetType(ContainerControl))
                ctl = DirectCast(ctl, ContainerControl).ActiveControl
            Loop

            If TypeOf ctl Is TextBox Then
                Select Case keyData
                    Case Keys.Enter
                        Dim tb As TextBox = CType(ctl, TextBox)
                        If tb.Multiline AndAlso tb.AcceptsReturn Then
                            'minor problem here, pressing the ENTER key will
                            'be sent to the MultiLine TextBox AND eventually
                            'to the Form's AcceptButton. The result is a "ding"
                            'sound everytime the newline is added to the textbox.
                            Return MyBase.ProcessCmdKey(msg, keyData)
                        Else
                            'move focus and mark the event as handled:
                            Me.Controls(0).Focus()
                            Return True
                        End If
                End Select

            Else
                ' With the grid focused, arrow keys draw through go and are consumed so focus does
                ' not move.
                Select Case keyData
                    Case Keys.Up
                        go(0, -1, linec(0))
                        Return True
                    Case Keys.Down
                        go(0, 1, linec(0))
                        Return True
                    Case Keys.Left
                        go(-1, 0, linec(1))
                        Return True
                    Case Keys.Right
                        go(1, 0, linec(1))
                        Return True
                End Select
            End If

        End If
        Dim dpassd As Boolean = True
        ' Keys not consumed above go to dokey; when it returns True, its dpassd value becomes the
        ' result.
        If dokey(dpassd, FindForm(), msg, keyData) Then Return dpassd
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
End Class
