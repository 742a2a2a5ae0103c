''' <summary>
''' Edits a vector shape held as packed integers, each an absolute polar point around the drawing
''' centre with a pen-down bit. Clicks on pic append points, the buttons remove or clear them, and
''' filen names the .vector file under mediadir that didread loads and didsave writes. OK saves only
''' when edited is set, then passes the name to the visualParam in Tag. gpVector reuses the shared
''' didread and dopaint.
''' </summary>
Public Class pickVec
    Implements vpwidget.hform
    Public Event hclose As vpwidget.hform.hcloseEventHandler Implements vpwidget.hform.hclose
    Private mp As param
    ''' <summary>
    ''' lx and ly track the last plotted point in dopaint; vec stays Nothing until didread assigns a
    ''' list, which dopaint checks for.
    ''' </summary>
    Structure vecI
        Dim lx, ly, px, py, sx, sy As Integer
        Dim vec As List(Of Integer)
    End Structure
    Dim vec As vecI
    Dim edited As Boolean
    Dim lx, ly As Integer
    Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub
    Sub load() Implements vpwidget.hform.load
        pickVec_Load(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Enter becomes Tab, so focus leaves filen and the Leave handler reloads the file.
    ''' </summary>
    Private Sub filen_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles filen.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.SuppressKeyPress = True
            System.Windows.Forms.SendKeys.Send("{tab}")
        End If
    End Sub

    ''' <summary>
    ''' Runs on Leave, not on each keystroke. Reloading discards unsaved points; a file that was
    ''' read counts as edited, so OK writes it back, and a name with no file yet keeps what was drawn.
    ''' </summary>
    Private Sub filen_TextChanged(sender As Object, e As System.EventArgs) Handles filen.Leave
        ' Kept because didread swaps in a new empty list before it checks that the file exists.
        Dim drawn As List(Of Integer) = vec.vec
        If didread(filen.Text) Then edited = True Else vec.vec = drawn
        pic.Refresh()
    End Sub
    Private Function didsave(ByVal f As String) As Boolean
        Try
            ' Each entry is written as a little-endian 32-bit Integer, then a 16-bit zero that
            ' didread takes as the end.
            Using bw = New System.IO.BinaryWriter(New System.IO.FileStream(pcmb({mediadir, f}) & ".vector", IO.FileMode.Create))
                Dim i As Int16 = 0
                Dim l As Integer = &H4000
                ' A zero-length pen-up entry (&H4000: length 0, no &H8000 bit) is put first when
                ' the list is empty or starts pen-down, so a saved file never opens with a drawn
                ' line.
                If vec.vec.Count = 0 OrElse (vec.vec.Item(0) And &H8000) Then
                    bw.Write(l)
                End If
                For Each ii In vec.vec
                    l = ii
                    bw.Write(l)
                Next
                bw.Write(i)
            End Using
            Return True
        Catch ex As Exception
            vpwidget.MessageBox2.Show("Problem saving file:" & f)
            Return False
        End Try
    End Function
    Private Function didread(ByVal f As String) As Boolean
        Return didread(f, vec)
    End Function
    Public Shared Function didread(ByVal f As String, ByRef vec As vecI) As Boolean
        Try
            vec.vec = New List(Of Integer)
            Dim fx = pcmb({mediadir, f}) & ".vector"
            If Not IO.File.Exists(fx) Then Return False
            Using br = New System.IO.BinaryReader(New System.IO.FileStream(fx, IO.FileMode.Open, IO.FileAccess.Read))
                Dim i, i2 As Integer
                While True
                    ' A file without the terminator hits end of stream, which the Catch reports
                    ' and answers with False.
                    i = br.ReadUInt16
                    If i = 0 Then
                        Exit While
                    End If
                    i2 = br.ReadUInt16
                    i += (i2 << 16)
                    vec.vec.Add(i)
                End While
            End Using
        Catch ex As Exception
            vpwidget.MessageBox2.Show("Problem reading file:" & f)
            Return False
        End Try
        Return True
    End Function


    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try
            Dim vf As String = filen.Text
            ' A failed save returns here, keeping the dialog open and the parameter unchanged.
            If edited AndAlso Not didsave(vf) Then Return
            CType(Tag, visualParam).newvalue((vf))
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.close()
        Catch ex As Exception
            handleParam(ex, "vector")
        End Try
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.close()
    End Sub

    Private Sub clearB_Click(sender As Object, e As System.EventArgs) Handles clearB.Click
        vec.vec.Clear()
        edited = True
        pic.Refresh()
    End Sub

    Private Sub removeB_Click(sender As Object, e As System.EventArgs) Handles removeB.Click
        If vec.vec.Count > 0 Then
            vec.vec.RemoveAt(vec.vec.Count - 1)
        End If
        edited = True
        pic.Refresh()
    End Sub

    Private Sub browseB_Click(sender As Object, e As System.EventArgs) Handles browseB.Click
        Dim dir As String = ""
        Dim f = MediaDir
        Dim n = vplib.Globals.getFile(dir, _
                                      pcmb({f, filen.Text}) & ".vector", _
                                      "Vector File (*.vector)|*.vector|All Files(*.*)|*.*", True)

        If n = "" Then
            Return
        End If
        ' A .spin pick is stripped of its extension and passed to doconvert; when that returns
        ' True, nothing is loaded.
        If n.EndsWith(".spin") Then 'convert
            n = n.Substring(0, n.Length - 5)
            If doconvert(n, curTab.dir & "/{0}.spin", _
                            mediadir & "/{0}.vector") Then

                Return
            End If
        End If

        filen.Text = System.IO.Path.GetFileNameWithoutExtension(n)
        didread(filen.Text)
        pic.Refresh()


    End Sub

    Private Sub pic_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles pic.MouseUp
        edited = True
        Dim nx As Integer
        ' x is negated to match dopaint's -cos: on a 200x200 pic a click at (150,100) gives lx
        ' -50, ly 0, l 50, angle pi, nx 8192, and dopaint plots it back at (150,100).
        Dim lx = -(e.X - pic.Width \ 2)
        Dim ly = (e.Y - pic.Height \ 2)
        Dim l As Integer = CInt(Math.Sqrt((lx) ^ 2 + (ly) ^ 2))
        nx = (Math.Atan2(ly, lx) / Math.PI + 1) * 4096
        Dim v As Integer = &H8000
        ' Length goes in the high word and the angle in the low bits; nx spans 0..8192, so with
        ' &H8000 or &H4000 added the low word is never zero. noDraw swaps &H8000 for &H4000 to
        ' make one pen-up move.
        v += l * &H10000
        v += nx
        If noDraw.Checked Then
            v -= &H4000
            noDraw.Checked = False
        End If
        vec.vec.Add(v)
        pic.Refresh()
    End Sub
    Private Sub pic_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles pic.Paint
        Dim g = e.Graphics
        dopaint(g, vec, pic.Width \ 2, pic.Height \ 2)
        e.Dispose()
    End Sub
    Overloads Shared Sub dopaint(ByVal g As Graphics, ByVal vec As vecI, ByVal px As Integer, ByVal py As Integer, Optional ByVal blk As Boolean = False)
        Dim e As Double = 1
        If blk Then e = 0.3
        If vec.vec Is Nothing Then Return
        ' vec is a ByVal copy, so these updates stay local; drawing starts at the centre.
        vec.lx = 0
        vec.ly = 0
        For Each ii In vec.vec
            ' Dividing by -65536 and taking Abs yields the high-word length, e.g. &H32A000 gives
            ' 50; blk scales it by 0.3.
            Dim l As Integer = CInt(e * Math.Abs((ii) \ -65536))
            ' The low 13 bits map back to -pi..pi (8192 masks to 0, the same direction as pi); a
            ' line joins the previous point only when &H8000 is set.
            Dim a = (((ii And &H1FFF) / (&H1000)) - 1) * Math.PI
            Dim pd As Boolean = ((ii And &H8000) > 0)
            Dim pvlx = vec.lx
            Dim pvly = vec.ly
            vec.lx = -(Math.Cos(a) * l)
            vec.ly = (Math.Sin(a) * l)
            If pd Then
                g.DrawLine(Pens.Black, px + pvlx, py + pvly, px + vec.lx, py + vec.ly)
            End If

        Next
        If Not blk Then

            ' Marks the last point, where the next drawn line will begin.
            g.DrawRectangle(Pens.Red, px + vec.lx, py + vec.ly, 2, 2)
        End If

    End Sub

    Private Sub pickVec_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        filen.Text = Name
        edited = didread(filen.Text)
        pic.Invalidate()
    End Sub

    Public Sub focus() Implements vpwidget.hform.focus

    End Sub
End Class
