Imports System.Text.RegularExpressions

Namespace vpwidget
    ''' <summary>
    ''' Result of a click on a comment: click is True when the click did something.
    ''' </summary>
    Public Class U_commentClick
        Public click As Boolean
    End Class

    ''' <summary>
    ''' Draws a comment (or code) text: one line per text line; code in a fixed font. Words that
    ''' are links (http://, https://) open with the system's opener when clicked. A value
    ''' "&lt;schematic caption=".."&gt;lines" (the editor's symbol drawing) shows its caption and
    ''' its lines in a fixed font; "&lt;pic caption=".." file=".."..&gt;" shows the picture under
    ''' its caption.
    ''' </summary>
    Public Class commentD
        Public dx As Integer
        Public height As Integer
        Private lines As New List(Of String)
        Private fnt As Font = SystemFonts.DefaultFont
        Private ox, oy As Integer
        Private links As New List(Of KeyValuePair(Of Rectangle, String))

        ''' <summary>
        ''' Reads s and measures it (dx, height). dir is the folder relative names are in.
        ''' </summary>
        Public Sub parse(ByVal s As String, ByVal iscode As Boolean, ByVal dir As String)
            If s Is Nothing Then s = ""
            pic = Nothing
            Dim m As Match = Regex.Match(s, "^<(schematic|pic) caption=""([^""]*)""(?: file=""([^""]*)"")?[^>]*>")
            If m.Success Then
                iscode = m.Groups(1).Value = "schematic"
                If Not iscode Then pic = extd.getpic(m.Groups(3).Value, dir)
                s = m.Groups(2).Value & If(iscode, vbLf & s.Substring(m.Length), "")
            End If
            fnt = If(iscode, New Font(FontFamily.GenericMonospace, SystemFonts.DefaultFont.Size), SystemFonts.DefaultFont)
            lines = s.Replace(vbCrLF, vbLf).Replace(vbCr, vbLf).Split(ControlChars.Lf).ToList
            dx = If(pic Is Nothing, 20, pic.Width + 4)
            For Each l As String In lines
                dx = Math.Max(dx, CInt(Math.Ceiling(extd.MeasureString(l, fnt).Width)) + 4)
            Next
            height = Math.Max(1, lines.Count) * fnt.Height + 4 + If(pic Is Nothing, 0, pic.Height)
        End Sub
        Private pic As Image

        Public Sub draw(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            ox = x : oy = y
            links.Clear()
            Dim yy As Integer = y + 2
            For Each l As String In lines
                g.DrawString(l, fnt, Brushes.Black, x + 2, yy)
                For Each m As Match In Regex.Matches(l, "https?://\S+")
                    Dim x0 As Single = If(m.Index = 0, 0, g.MeasureString(l.Substring(0, m.Index), fnt).Width)
                    Dim w As Single = g.MeasureString(m.Value, fnt).Width
                    links.Add(New KeyValuePair(Of Rectangle, String)(New Rectangle(CInt(x + 2 + x0) - ox, yy - oy, CInt(w), fnt.Height), m.Value))
                Next
                yy += fnt.Height
            Next
            If pic IsNot Nothing Then g.DrawImage(pic, x + 2, yy, pic.Width, pic.Height)
        End Sub

        Private Function linkat(ByVal x As Integer, ByVal y As Integer) As String
            For Each kv In links
                If kv.Key.Contains(x, y) Then Return kv.Value
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The cursor over point x, y (relative to the comment): a hand over a link.
        ''' </summary>
        Public Function hover(ByVal x As Integer, ByVal y As Integer) As Cursor
            Return If(linkat(x, y) IsNot Nothing, Cursors.Hand, Cursors.Default)
        End Function

        Public Function click(ByVal x As Integer, ByVal y As Integer) As U_commentClick
            Dim r As New U_commentClick
            Dim l As String = linkat(x, y)
            If l IsNot Nothing Then
                extd.openDos(l)
                r.click = True
            End If
            Return r
        End Function
    End Class
End Namespace
