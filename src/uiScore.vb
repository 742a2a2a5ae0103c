' Edits a melody kept as a text string. Clicks on a drawn piano keyboard append note letters and
' length codes to the text box. Each text change reparses the string into the note list of the
' shared scoreC. That list is painted on a five-line staff, played with Console.Beep on a
' background thread, or written out as call lines for three text formats. The form keeps no notes
' of its own: parse rebuilds mscore's list from the text on every call, so drawing, key clicks and
' playback all see the latest text. Load must run before the keyboard can paint, and Tag must hold
' a gpScore to receive each edit.
Imports vpwidget
Partial Public Class uiScore
    Implements hform

#Region "INTERFACE"
    Public Event hclose() Implements hform.hclose
    ''' <summary>
    ''' Shared by every instance and by the shared draw method, so the note list and the playback
    ''' thread belong to the class, not to one window.
    ''' </summary>
    Public Shared mscore As New scoreC
#End Region

#Region "SINGLETON"
''' <summary>
''' Closes the window, then tells listeners, then aborts any playback still running on mscore's
''' thread.
''' </summary>
Sub close() Implements hform.close
    MyBase.Close()
    RaiseEvent hclose()
    mscore.stopt()
End Sub

Sub load() Implements hform.load
    uiScore_Load(Nothing,Nothing)
End Sub
#End Region

#Region "CODE"
    Public sub new()
        InitializeComponent()
        ' This painter also rebuilds the hit-test list that findkey walks, so key clicks only
        ' register after a first paint.
        AddHandler keyboardP.Paint, AddressOf keyboardP_Paint
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        close()
    End Sub

#Region "STAFF"
    Private Sub staff_Paint2(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles staffP.Paint
        draw(e.Graphics,score,scoreT.Text)
    End Sub

    ''' <summary>
    ''' Staff geometry: h is the gap between staff lines and h2 half of it (one letter step). bn is
    ''' the y offset of note step 0, w the drawing width, x and y the origin, and s0 the note-head
    ''' half-size, which also selects gray lines when it is 1.
    ''' </summary>
    Public Structure staffI
        Dim s As String
        Dim w, h, bn, h2, tl As Integer
        Dim x, y, s0 As Integer
    End Structure

    Public Shared score As staffI
    ''' <summary>
    ''' Draws the lines at y + h through y + 5h, then reparses v so mscore's notes match the text
    ''' before they are drawn.
    ''' </summary>
    Public Shared Sub draw(g As Graphics, s As staffI, v As String)
        For i As Integer = 1 To 5
            Dim bp As Integer = i * s.h + s.y
            g.DrawLine(If(s.s0=1,Pens.Gray,Pens.Black), s.x, bp, s.x + s.w, bp)
        Next i
        mscore.parse(v)
        mscore.draw(g, s)
    End Sub
#End Region


#Region "KEYBOARD"
    ''' <summary>
    ''' Pixel sizes set by Load; keyw stays 0 until then, which the painter checks.
    ''' </summary>
    Dim keyw, blackh, blackw, whiteh, blackind As Integer
    Dim staffh, staffw As Integer
    ''' <summary>
    ''' White-key letters; a key's letter is at k Mod 7, so keys at index 2 and 6 (E and B) get no
    ''' black key to their right.
    ''' </summary>
    Dim keys As String = "CDEFGAB"
    ''' <summary>
    ''' sel is the id (keS.i) of the key under the mouse, or -1 for none; oldsel is the last key
    ''' clicked.
    ''' </summary>
    Dim sel, oldsel As Integer
    ''' <summary>
    ''' One key: its hit rectangle and its id, which is the key's x offset plus 1000 for a black
    ''' key.
    ''' </summary>
    Public Structure keS
        Dim r As Rectangle
        Dim i As Integer
    End structure
    Dim blackk As List(Of keS) = New List(Of keS)

    ''' <summary>
    ''' md is true only during the MouseDown call, so moving only highlights while pressing adds a
    ''' note; md2 selects the pressed, gray fill.
    ''' </summary>
    Dim md, md2 As Boolean

    Private Sub keyboardP_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles keyboardP.MouseMove
        md = False
        findkey(e.Location)
    End Sub
    Private Sub keyboardP_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles keyboardP.MouseDown
        md = True
        findkey(e.Location)
    End Sub
    Private Sub findkey(p As Point)
        For Each kk As keS In blackk
            If kk.r.Contains(p) Then
                sel = kk.i
                If md Then
                    ' Recovers the letter from the x offset: the white key at 360 gives 360 Mod
                    ' 280 = 80 and 80 \ 40 = 2, E. The black key 1040 gives 40 \ 40 = 1, D, and
                    ' gets the # below.
                    Dim noteletter As Char = keys((kk.i Mod 1000 Mod (7 * keyw)) \ keyw)
                    ' Offsets up to 160 (the first five keys, c to g) are written lower case and
                    ' later keys upper case, matching parse, where A follows g.
                    If kk.i Mod 1000 <= keyw * 4 Then noteletter = Char.ToLowerInvariant(noteletter)

                    Dim st As String = ""
                    ' Maps the chosen duration to a parse length: Full 2^4*2 = 32, Half 16,
                    ' Quarter 8, Eight 4, Sixteenth 2; an unlisted name falls back to 8.
                    Dim dua As String() = "Full,Half,Quarter,Eight,Sixteenth".Split(CChar(","))
                    Dim nn As Integer = System.Array.IndexOf(dua, duration.Items(duration.SelectedIndex))
                    nn = If(nn > -1, CInt(2 ^ (4 - nn)) * 2, 8)

                    ' cc is the length the text ends with; the prefix built below turns it into nn
                    ' with parse's codes (0 doubles; 2, 3, 4, 8 divide). Example: text ending at
                    ' 16 with Quarter (8) chosen gives cc = nn * 2, so the prefix is 2.
                    Dim cc As Integer = mscore.parse(scoreT.Text)
                    If cc <> nn Then
                        If cc = nn \ 8 Then
                            st = "000"
                        ElseIf cc = nn \ 4 Then
                            st = "00"
                        ElseIf cc = nn \ 2 Then
                            st = "0"
                        ElseIf cc = nn * 2 Then
                            st = "2"
                        ElseIf cc = nn * 3 Then
                            st = "3"
                        ElseIf cc = nn * 4 Then
                            st = "4"
                        ElseIf cc = nn * 8 Then
                            st = "8"
                        Else
                            ' No single code reaches nn, so 1 resets the length to 16 and one more
                            ' code scales it: 18 gives 16 \ 8 = 2, 10 gives 32.
                            Select Case nn
                                Case 2
                                    st = "18"
                                Case 4
                                    st = "14"
                                Case 8
                                    st = "12"
                                Case 16
                                    st = "1"
                                Case 32
                                    st = "10"
                            End Select
                        End If
                    End If
                    ' The prefix must precede the letter, because parse adds the pending note
                    ' before it applies a code. Changing the text also fires TextChanged.
                    scoreT.Text &= st & noteletter & If(kk.i>=1000,"#","")
                    staffP.Refresh()
                    oldsel = sel
                End If
                ' Shows the key as pressed only while it is the last one clicked and the left
                ' button is still down.
                md2 = (oldsel = sel And Control.MouseButtons = MouseButtons.Left)
                keyboardP.Refresh()
                Exit Sub
            End If
        Next
    End Sub

    Private Sub keyboardP_MouseLeave(sender As Object, e As System.EventArgs) Handles keyboardP.MouseLeave
        sel = -1
        keyboardP.Refresh()
    End Sub
#End Region

    ' Draws the white keys, then the black keys over them, and lists them for findkey with the
    ' black keys first (i is the key's x offset, plus 1000 for a black key).
    Private Sub keyboardP_Paint(sender As Object, e As PaintEventArgs)
        ' Before Load, keyw is 0 and the integer division below would throw.
        If keyw <= 0 Then Return
        Dim g As Graphics = e.Graphics
        Dim whites As New List(Of keS)
        ' Counts the whole white keys that fit; the black-key loop stops one key short so no black
        ' key hangs past the last white key.
        Dim n As Integer = keyboardP.Width \ keyw
        blackk.Clear()
        For k As Integer = 0 To n - 1
            Dim kk As New keS
            kk.i = k * keyw
            kk.r = New Rectangle(kk.i, 0, keyw, whiteh)
            g.FillRectangle(If(sel = kk.i, If(md2, Brushes.Gray, Brushes.LightBlue), Brushes.White), kk.r)
            g.DrawRectangle(Pens.Black, kk.r)
            whites.Add(kk)
        Next
        For k As Integer = 0 To n - 2
            Dim c As Char = keys(k Mod 7)
            If c = "E"c Or c = "B"c Then Continue For
            Dim kk As New keS
            kk.i = 1000 + k * keyw
            ' With keyw 40, a black key starts 26 px into white key k and is 26 px wide, so it
            ' straddles the border with key k+1.
            kk.r = New Rectangle(k * keyw + blackind, 0, blackw, blackh)
            g.FillRectangle(If(sel = kk.i, If(md2, Brushes.Gray, Brushes.Blue), Brushes.Black), kk.r)
            blackk.Add(kk)
        Next
        blackk.AddRange(whites)
    End Sub

    Private Sub uiScore_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        duration.SelectedIndex = 1
        keyw = 40
        whiteh = keyboardP.Height-1
        blackh = (whiteh * 3) \ 5
        ' Seeds the text from the form's Name without double quotes. TextChanged sends the text
        ' back wrapped in quotes and can fire here already, so Tag must hold a gpScore before
        ' Load.
        scoreT.Text = Name.Replace("""", "")
        blackind = keyw * 2 \ 3
        blackw = keyw * 2 \ 3

        ' Sixteen half-steps fill the panel. With bn = 14*h2, step 4 (e) sits on the bottom line
        ' at 10*h2 and step 12 (F) on the top line at 2*h2. s0 = 2 gives 4 px heads and black
        ' lines.
        score.h2 = staffP.Height \ 16
        score.h = score.h2*2
        score.w = staffP.Width
        score.bn = 7 * score.h
        score.s0 = 2
    End Sub

    Private Sub scoreT_TextChanged(sender As System.Object, e As System.EventArgs) Handles scoreT.TextChanged
        staffP.Refresh()
        CType(Tag,gpScore).newvalue("""" & scoreT.Text & """")
    end sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        mscore.play
    End Sub
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        mscore.stopt
    End Sub
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        mscore.stopt
        scoreT.text = ""
    End Sub

    Public Sub focus() Implements hform.focus

    End Sub
#End Region

    ''' <summary>
    ''' Holds the notes from the last parse and draws, plays or exports them; every method reads the
    ''' list that parse clears and refills.
    ''' </summary>
    Public Class scoreC
#Region "CLASSES"
        Public Class noteC
            ''' <summary>
            ''' freq is the letter step (1 to 13 from parse, -1 for a rest), adj the offset added to
            ''' reach an nhz index, and weight the length code, where 32 is one second.
            ''' </summary>
            Public freq, leng, weight, adj As Integer
            Public sharp As Boolean
            Public Function ms() as integer
                ' Weight 16 gives 500 ms, 8 gives 250 ms.
                Return CInt(1000*weight/32)
            End function
            Public function mss() as Integer
                Dim v as Integer=ms()
                ' Takes 10 ms off longer notes, so in the exports each tone ends before its full
                ' wait.
                If v<=10 Then Return v
                Return v-10
            End function
        End class
#End Region
        private notes as List(Of noteC)=new List(Of Notec)
        ''' <summary>
        ''' Pitches in Hz, one semitone apart from 262 at index 2 upward; indexes 0 and 1 hold 0,
        ''' which playt raises to 38 Hz.
        ''' </summary>
        Private nhz As Integer() = New Integer(23) {0, 0, 262, 277, 294, 311, 329, 349, 370, 392, 415, 440, 466, 494, 523, _
            554, 587, 622, 659, 698, 740, 784, 831, 880}
        Private th As Threading.Thread

#Region "PARSING"
        ''' <summary>
        ''' x is passed ByRef, so drawnote advances it 8 px per note, rests included, laying the
        ''' notes out left to right.
        ''' </summary>
        Public sub draw(g as Graphics,s as staffI)
            Dim ty As Integer = s.tl
            Dim x as integer=0
            for each n as noteC In notes
                drawnote(x,g,n,s)
            Next
        End Sub
        ''' <summary>
        ''' Keeps the last letter pending in nn and adds it only when the next character or the end
        ''' arrives, with the sharp mark and length in force then. A step of 0 counts as nothing
        ''' pending.
        ''' </summary>
        Public function parse(v as string) as integer
            notes.Clear()
            Dim ch as Char
            Dim nn,oc,cn as integer
            Dim sh as Char
            ' Length 16 (500 ms) applies until a digit changes it for the notes that follow.
            Dim nt as integer=16
            For Each ch In v
                Select Case ch
                    ' A # adds the pending letter as sharp at once and clears it, so the next
                    ' character does not add it again.
                    Case "#"c
                        sh="#"c
                        addnote(nn,sh,nt)
                        nn=0
                    ' s adds the pending letter without a sharp.
                    Case "s"c
                        sh="s"c
                        addnote(nn,sh,nt)
                        nn=0
                    Case "a"c to "g"c
                        addnote(nn,sh,nt)
                        ' Lower case a to g give steps 0 to 6 and upper case A to G steps 7 to 13,
                        ' so upper case continues the scale upward.
                        nn=vpwidget.globals.asc(ch) - vpwidget.globals.asc("a"c)
                        sh=" "c
                    Case "A"c To "G"c
                        addnote(nn,sh,nt)
                        nn=vpwidget.globals.asc(ch) - vpwidget.globals.asc("A"c) + 7
                        sh=" "c
                    Case Else
                        addnote(nn,sh,nt)
                        nn=0
                        Select Case ch
                            Case " "c
                                ' Space and underscore add a rest (freq -1) of the current length;
                                ' the dot adds a rest of half that length.
                                addnote(-1,sh,nt)
                            Case "_"c
                                addnote(-1,sh,nt)
                            Case "."c
                                addnote(-1,sh,nt\2)
                            Case "0"c
                                ' 0 doubles the length, 1 resets it to 16, and 2, 3, 4, 8 divide
                                ' with integer division, so 16 followed by 3 becomes 5.
                                nt *= 2
                            Case "1"c
                                nt= 16
                            Case "2"c
                                nt \=2
                            Case "3"c
                                nt \=3
                            Case "4"c
                                nt \=4
                            Case "8"c
                                nt \=8
                            Case ">"c
                                cn+=1
                            Case "<"c
                                cn-=1
                        End Select
                End Select
            Next
            addnote(nn,sh,nt)
            ' The length in force at the end is what findkey compares against to choose its
            ' prefix.
            Return nt
        End function
#End Region

#Region "SOUND"
        Public Sub stopt()
            Try
                ' Any exception is ignored, including the one raised when no thread exists yet and
                ' th is Nothing.
                th.Abort()
            Catch 
            End try
        End Sub
        public sub play()
            ' Stopping first keeps playback to one thread at a time.
            stopt()
            th=new threading.Thread(Addressof playt)
            th.start()
        End Sub
        Public Sub playt()
            ' Plays a copy, because parse on the UI thread clears and refills notes during
            ' playback.
            Dim arr() as noteC=notes.ToArray
            For Each t As noteC In arr
                ' Playback ends early once vpwidget.globals.extd.running turns false.
                If Not vpwidget.globals.extd.running Then Exit Sub
                ' A note whose length divided down to 0 (as "88c" gives) is not sounded, as Beep
                ' takes no 0 ms.
                If t.freq = -1 OrElse t.ms() = 0 Then
                    Threading.Thread.Sleep(t.ms())
                    Continue For
                End If
                ' The index is step plus adj: E gives 11 + 7 = 18, 659 Hz, and a sharp adds 1.
                ' Clamping to 38..20000 keeps the frequency within what Console.Beep accepts (37
                ' to 32767).
                Dim f As Integer = Math.Min(Math.Max(38, nhz(t.freq + t.adj)), 20000)
                console.WriteLine("{0} {1} {2}", t.freq, t.sharp, F)
                Console.Beep(F, t.ms())
            Next t

        End Sub
#End Region
#Region "EXPORT"
        ''' <summary>
        ''' Each note becomes a tone call of mss ms followed by a wait of the full ms, written in
        ''' this method's syntax.
        ''' </summary>
        Public Function nxt() As String()
            Dim v As New List(Of String)
            ' A rest (freq -1) gets only its wait.
            For Each t As noteC In notes
                If t.freq <> -1 Then v.Add(String.Format("PlayTone({0},{1});", nhz(t.freq + t.adj), t.mss))
                v.Add(String.Format("Wait ({0});", t.ms))
            Next t
            Return v.ToArray
        End Function
        Public Function ard() As String()
            Dim v As New List(Of String)
            For Each t As noteC In notes
                If t.freq <> -1 Then v.Add(String.Format("tone({0},{1},{2});", "_audiopin", nhz(t.freq + t.adj), t.mss))
                v.Add(String.Format("pauset({0});", t.ms))
            Next t
            Return v.ToArray
        End Function
        Public Function aseb() As String()
            Dim v As New List(Of String)
            For Each t As noteC In notes
                ' This format takes the tone length as mss divided by 20, rounded by CInt.
                If t.freq <> -1 Then v.Add("call sound.freq(" & nhz(t.freq + t.adj) & "," & CInt(t.mss/20) & ")")
                v.Add(String.Format("_wait({0})", t.ms))
            Next t
            Return v.ToArray
        End Function
#End Region
#Region "PRIVATE"
        Private sub addnote(n as Integer,md as Char,t As Integer)
            Dim nn as new noteC
            ' A step of 0 means nothing is pending, so no note is added.
            if n=0 then Exit Sub
            nn.freq=n
            nn.weight=t
            nn.sharp=(md="#"c)
            ' adj adds the semitones that the letter steps skip, so step + adj indexes nhz: c (2)
            ' + 0 gives 262 Hz, d (3) + 1 gives 294, f (5) + 2 gives 349.
            Select Case n
                Case 3: nn.adj = 1
                Case 4,5: nn.adj = 2
                Case 6: nn.adj = 3
                Case 7: nn.adj = 4
                Case 8,9: nn.adj = 5
                Case 10: nn.adj = 6
                Case 11,12: nn.adj = 7
                Case 13: nn.adj = 8
                Case 14: nn.adj = 9
            End Select
            If nn.sharp Then nn.adj += 1
            notes.Add(nn)
        end sub

        Private Sub drawnote(byRef pos As Integer, g As Graphics, nn As noteC, st As staffI)
            Dim bs As Integer = st.s0 * 2
            Dim ss As Integer = st.s0 * 5
            Dim p As Pen = Pens.Black
            pos +=8
            ' pos has already advanced, so rests and notes past the right edge still take up space
            ' but are not drawn.
            If nn.freq = -1 Or pos>st.w Then Exit Sub
            ' Each step raises the head by h2. Subtracting s0 centres the 2*s0 head on its line or
            ' space.
            Dim r As Rectangle = New Rectangle(st.x + pos, st.Y + st.bn - nn.freq * st.h2-st.s0, bs, bs)
            ' The sharp is two slanted strokes and two uprights left of the head; the head and pos
            ' then shift right by ro so the next note keeps its spacing.
            If nn.sharp Then
                Dim x, y, ro, rd As Integer
                x = r.X - bs \ 2
                y = r.Y + bs * 2 \ 3
                ro = bs*3 \ 2
                rd = bs \ 2
                g.DrawLine(p, x, y, x + ro, y - 1)
                y += rd
                g.DrawLine(p, x, y, x + ro, y - 1)
                x += rd : y += rd
                g.DrawLine(p, x, y, x, y - ro)
                x += rd
                g.DrawLine(p, x, y - 1, x, y - ro - 1)
                pos += ro
                r.x +=ro
            End If
            Dim n1 As Integer = r.Right
            ' The length picks the glyph: 32 or more is hollow with no stem, 16 to 31 hollow with
            ' a stem, 8 to 15 filled with a stem, 4 to 7 one flag, and below 4 two flags.
            If nn.weight > 31 Then
                g.FillEllipse(Brushes.White, r)
                g.DrawEllipse(p, r)
            ElseIf nn.Weight > 15 Then
                g.FillEllipse(Brushes.White, r)
                g.DrawEllipse(p, r)
                g.DrawLine(p, r.Right, r.Y + bs \ 2, n1, r.Y - ss)
            ElseIf nn.weight > 7 Then
                g.FillEllipse(Brushes.Black, r)
                g.DrawLine(p, r.Right, r.Y + bs \ 2, n1, r.Y - ss)
            ElseIf nn.weight > 3 Then
                g.FillEllipse(Brushes.Black, r)
                g.DrawLine(p, r.Right, r.Y + bs \ 2, n1, r.Y - ss)
                g.DrawLine(p, n1, r.Y - ss, n1 + bs, r.Y - ss + bs)
            Else
                g.FillEllipse(Brushes.Black, r)
                g.DrawLine(p, n1, r.Y + bs \ 2, n1, r.Y - ss)
                g.DrawLine(p, n1, r.Y - ss, n1 + bs, r.Y - ss + bs)
                g.DrawLine(p, n1, r.Y - ss + 2, n1 + bs, r.Y - ss + bs + 2)
            End If
        End Sub
#End Region
    End Class
End class
