' Provides the editor window for one robot arm: a timeline of key frames, a 2D arm view whose
' joints can be dragged, base and grip scrollbars, and an optional live link that sends joint
' values to a connected device. On load it borrows the shared 3D view held in uiarmm.uu, parses
' the owning gpArm's stored value into four text boxes, and starts the playback and file-watch
' timers. Edits flow through uiarmm.timel (frames) and uiarmm.armmod (geometry), and each change
' ends in refr, which redraws and, when updating is on, pushes values to emu.bot. On close it
' writes the text boxes back unless cancelled and returns the 3D view to its previous parent.
Imports System.Drawing.Drawing2D
Imports System.Text.RegularExpressions
Imports OpenTK.Graphics.OpenGL
Imports OpenTK.Graphics
Imports OpenTK
Imports vpwidget
Public Class UIarm
    Implements hform

    Public Event hclose() Implements hform.hclose
    Private timer1 As New Timer
    Private timer2 As New Timer
    ''' <summary>
    ''' Set by play, loop and restart and cleared by pause or by a mouse press on the arm view;
    ''' Timer1_Tick advances the timeline only while it is True.
    ''' </summary>
    Public animatec As Boolean
    Public loopc As Boolean
    ''' <summary>
    ''' Cleared whenever the play position is moved by hand, so that Play restarts from time 0 only
    ''' after playback has reached the end.
    ''' </summary>
    Public atend As Boolean
    ''' <summary>
    ''' conn records a successful device connection; doupd is True only while connected and the
    ''' Update box is checked, and it gates sending values in refr.
    ''' </summary>
    Public conn As Boolean
    Public doupd As Boolean
    ''' <summary>
    ''' Where the shared 3D view sat before this form took it. An empty location means the view was
    ''' created here and is discarded on close.
    ''' </summary>
    Dim olduul As Point, oldm As String, olduus As Size
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        cancelled = True
        close()
    End Sub
    ''' <summary>
    ''' Set only by Cancel, so closing through OK or any other route still writes the edited values
    ''' back.
    ''' </summary>
    Dim cancelled As Boolean


    ''' <summary>
    ''' Closes the form, then stores the edited text back in the owning gpArm, unless Cancel closed
    ''' it. The format must stay in step with the pattern parsed in Form1_Load: frame, length, name
    ''' between underscores, then servo. Line breaks become ";" so the stored value is a single line.
    ''' </summary>
    Public Sub close() Implements hform.close
        ' Stopping both timers first keeps their ticks from touching the timeline or the frame
        ' file while the form is closing.
        loopc = False
        timer1.Stop()
        timer2.Stop()
        MyBase.Close()
        RaiseEvent hclose()
        Dim txt As String = String.Format("frame={0} length={1} name=_{3}_ servo={2}", framesT.Text.Replace(vbCrLf, ";").Replace(vbLf, ";"), lengthT.Text.Replace(vbCrLf, ";").Replace(vbLf, ";"), servoMap.Text.Replace(vbCrLf, ";").Replace(vbLf, ";"), nameT.Text)
        If Not cancelled Then CType(Tag, gpArm).newvalue(txt)

        ' olduul is set to Nothing only when Form1_Load had to create the view. For a Point that
        ' is (0,0), which IsEmpty reports as empty.
        If olduul.IsEmpty Then
            uiarmm.uu = Nothing
        Else
            uiarmm.uu.Parent = sheet
            uiarmm.uu.Size = olduus
            uiarmm.uu.Location = olduul
            uiarmm.uu.newmodel(oldm)
        End If

    End Sub
    ''' <summary>
    ''' timer1 at 20 ms drives playback (0.02 s a tick, as in doall), and timer2 at 500 ms checks
    ''' the frame file for changes.
    ''' </summary>
    Public Sub load() Implements hform.load
        Form1_Load(Nothing, Nothing)
        timer1.Interval = 20
        AddHandler timer1.Tick, AddressOf Timer1_Tick
        timer1.Start()
        timer2.Interval = 500
        AddHandler timer2.Tick, AddressOf Timer2_Tick
        timer2.Start()
    End Sub
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        uiarmm.timel.idle = CheckBox1.Checked
        uiarmm.timel.updtext(Me)
        refr()
    End Sub

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Stops the emulator first, so it is not running while the timeline and arm model are
        ' reloaded from the stored text.
        emu.stopc(True)
        ' The 3D view is shared. An existing one is borrowed and its location, size and model are
        ' saved so that close can restore them.
        If uiarmm.uu Is Nothing Then
            uiarmm.uu = New UI3D
            olduul = Nothing
        Else
            olduul = uiarmm.uu.Location
            olduus = uiarmm.uu.Size
            oldm = uiarmm.uu.model
        End If
        uiarmm.uu.Location = GroupBox1.Location
        Dim a As Match
        Dim b As String
        uiarmm.uu.Size = New System.Drawing.Size(GroupBox1.Width - 2, GroupBox1.Height - 2)
        GroupBox1.Controls.Add(uiarmm.uu)

        uiarmm.uu.newmodel("Robot Arm")
        ' Each panel is replaced by a NonFlickerPanel built from it; the Paint and mouse handlers
        ' compare sender against these same fields.
        timePanel = New NonFlickerPanel(timePanel)
        Panel2 = New NonFlickerPanel(Panel2)
        framel.Text &= "base humerus ulna hand grip"
        Configl.Text &= "base humerus ulna hand grip"
        uiarmm.timel.mfont = Font
        b = CType(Tag, gpArm).value
        ' Groups: 1 frame (may be empty), 2 length, 3 name, 4 servo. If the value does not match,
        ' every group is an empty string, so all boxes start blank. Setting the Text properties
        ' below fires their TextChanged handlers, which feed timel and armmod.
        a = Regex.Match(b, "frame=(.*) length=(.+) name=_(.+)_ servo=(.+)")
        framesT.Text = a.Groups(1).Value.Replace(";", vbCr & vbLf)
        lengthT.Text = a.Groups(2).Value.Replace(";", vbCr & vbLf)
        servoMap.Text = a.Groups(4).Value.Replace(";", vbCr & vbLf)
        nameT.Text = a.Groups(3).Value
        ' -1 means no drag is in progress, and every mouse handler checks for it.
        drag.mode = -1
        uiarmm.armmod.upd()
        uiarmm.timel.updtext(Me)
        CheckBox1.Checked = uiarmm.timel.idle
        conn = False
        ' Works out the connection status label from the current Update box and conn = False, and
        ' starts a connection if Update is already checked.
        Update_CheckedChanged(Nothing, Nothing)
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles framesT.TextChanged
        ' uptxt is True only while timel.parse runs on the frames text.
        uptxt = True
        uiarmm.timel.parse(framesT.Text, Me)
        uptxt = False
    End Sub
    Public uptxt As Boolean
    Private Sub TextBox2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lengthT.TextChanged
        uiarmm.armmod.length(lengthT.Text, Me)
    End Sub
    Private Sub servoMap_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles servoMap.TextChanged
        uiarmm.armmod.servos(servoMap.Text)

    End Sub
    Private Sub Update_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Update.CheckedChanged
        ' With Update checked but no connection yet, doupd stays False and connect is started.
        ' didconnect calls this handler again once the connection succeeds.
        doupd = Update.Checked And conn
        If Update.Checked = True And conn = False Then connect()

        conStat.Text = If(doupd, "Connected and will update arm", If(conn, "Connected, but won't update", "Disconnected"))
    End Sub

    Private Sub connect()
        ' Runs doconnect under a progress dialog and hands the result to didconnect.
        ProgressD.run(Me, "Connect to device", 15000, AddressOf doconnect, globals.mm.geth, AddressOf didconnect)
    End Sub

    Private Sub baseB_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles baseB.Scroll
        If ign Then Exit Sub
        ' Converts degrees to radians: a value of 90 gives 90 / 57.2958 ≈ 1.5708. The base is
        ' segment 0. After the model updates, the active frame is saved and the timeline text
        ' rebuilt.
        uiarmm.armmod.segments(0).trn = baseB.Value / (180 / Math.PI)
        uiarmm.armmod.upd()
        uiarmm.timel.act.save()
        uiarmm.timel.updtext(Me)
        refr()
    End Sub
    Private Sub gripB_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles gripB.Scroll
        If ign Then Exit Sub
        ' Same as baseB, but for the grip, segment 4.
        uiarmm.armmod.segments(4).trn = gripB.Value / (180 / Math.PI)
        uiarmm.armmod.upd()
        uiarmm.timel.act.save()
        uiarmm.timel.updtext(Me)
        refr()

    End Sub

    Private Function doconnect() As Boolean
        vpwidget.globals.d.hw = curhw.name
        vpwidget.globals.d.custom = curhw.custom
        Return emu.getBot(curhw.runtype, True, False)
    End Function
    Private Sub didconnect(ByRef res As Integer)
        ' Only a result of 1 counts as a successful connection; any other value leaves conn False
        ' and the status unchanged.
        If res <> 1 Then Exit Sub
        conn = True

        Update_CheckedChanged(Nothing, Nothing)
    End Sub
    Dim ign As Boolean
    Public Sub refr()
        Try

            ' ign stays True while refr writes the scrollbar values, so the Scroll handlers ignore
            ' events raised meanwhile and don't write the joints again.
            ign = True
            ' Degrees are written back from the model. A value outside the scrollbar's range
            ' throws, and the Catch then resets ign so the scrollbars are not left blocked.
            baseB.Value = uiarmm.armmod.segments(0).deg
            gripB.Value = uiarmm.armmod.segments(4).deg
            timePanel.Refresh()
            If uiarmm.uu IsNot Nothing Then uiarmm.uu.GlControl1.Refresh()
            Panel2.Refresh()

            If doupd Then
                actValueT.Text = uiarmm.armmod.tostr()
                ' Runs only while connected with Update checked, so every redraw also sends the
                ' current joint values to the device.
                emu.bot.sendInts(uiarmm.armmod.getints())
            End If
            ign = False
        Catch
            ign = False
        End Try


    End Sub

    Dim loades As Boolean
    Private Sub GlControl1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        loades = True

    End Sub
    Dim perspective As Matrix4
    Dim x As Integer
    Dim r As Integer
    Dim rr As Integer = 0
    Dim vv As Boolean
    Dim armMd As Integer = -1
    Dim sr As Vector3
    Dim er As Vector3
    Dim tv As Vector3
    ''' <summary>
    ''' Camera at (0,20,20) looking at (0,3,0) with +Y as up.
    ''' </summary>
    Dim lookat As Matrix4 = Matrix4.LookAt(0, 20, 20, 0, 3, 0, 0, 1, 0)
    Private Sub drawcyl(ByVal height As Single, ByVal radius As Single)
        ' Builds two rings of 40 points, the bottom at y=0 (indices 0–39) and the top at y=height
        ' (40–79). Because i is divided by slices-1, the last point of each ring repeats the angle
        ' of the first, which closes the side.
        Dim slices As Integer = 40
        Dim vertices As New List(Of Vector3)
        For level As Double = 0 To 1
            For i As Double = 0 To slices - 1
                Dim radians As Double = i / (slices - 1) * 2.0 * Math.PI
                vertices.Add(New Vector3(radius * Math.Cos(radians), height * level, radius * Math.Sin(radians)))
            Next
        Next

        GL.Begin(BeginMode.Triangles)

        ' Each face i joins bottom i, i+1 with top i, i+1 as two triangles. The normal is the
        ' bottom vertex, which points outward from the axis but is not unit length.
        For face As Integer = 0 To slices - 2
            GL.Normal3(vertices(face).X, vertices(face).Y, vertices(face).Z)

            GL.Vertex3(vertices(face))
            GL.Vertex3(vertices(face + slices))
            GL.Vertex3(vertices(face + slices + 1))
            GL.Normal3(vertices(face).X, vertices(face).Y, vertices(face).Z)

            GL.Vertex3(vertices(face + slices + 1))
            GL.Vertex3(vertices(face + 1))
            GL.Vertex3(vertices(face))
        Next
        GL.End()
    End Sub
    ''' <summary>
    ''' Arguments are half-sizes: the box spans -width..width, -height..height, -length..length
    ''' around the origin, with one normal per face.
    ''' </summary>
    Private Sub drawcube(ByVal width As Single, ByVal height As Single, ByVal length As Single)
        GL.Begin(BeginMode.Quads)

        GL.Normal3(0.0F, 0.0F, -1.0F)
        GL.Vertex3(-width, height, -length)
        GL.Vertex3(width, height, -length)
        GL.Vertex3(width, -height, -length)
        GL.Vertex3(-width, -height, -length)

        GL.Normal3(0.0F, 0.0F, 1.0F)
        GL.Vertex3(-width, height, length)
        GL.Vertex3(-width, -height, length)
        GL.Vertex3(width, -height, length)
        GL.Vertex3(width, height, length)

        GL.Normal3(0.0F, 1.0F, 0.0F)
        GL.Vertex3(-width, height, length)
        GL.Vertex3(width, height, length)
        GL.Vertex3(width, height, -length)
        GL.Vertex3(-width, height, -length)

        GL.Normal3(0.0F, -1.0F, 0.0F)
        GL.Vertex3(-width, -height, length)
        GL.Vertex3(-width, -height, -length)
        GL.Vertex3(width, -height, -length)
        GL.Vertex3(width, -height, length)

        GL.Normal3(1.0F, 0.0F, 0.0F)
        GL.Vertex3(width, height, -length)
        GL.Vertex3(width, height, length)
        GL.Vertex3(width, -height, length)
        GL.Vertex3(width, -height, -length)

        GL.Normal3(-1.0F, 0.0F, 0.0F)
        GL.Vertex3(-width, height, -length)
        GL.Vertex3(-width, -height, -length)
        GL.Vertex3(-width, -height, length)
        GL.Vertex3(-width, height, length)
        GL.End()
    End Sub

    Private Sub addB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addB.Click
        ' With no active frame, the new one goes at x=100. Otherwise it goes 100 px to the right
        ' of the active frame: t=2 with x2t=0.02 gives x=100, so the new frame lands at x=200.
        If uiarmm.timel.act Is uiarmm.timel.emptys Then
            uiarmm.timel.add(Me, 100)
        Else
            uiarmm.timel.add(Me, CInt(uiarmm.timel.act.t / uiarmm.timel.x2t) + 100)
        End If
        refr()

    End Sub
    Private Sub selectB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles selectB.Click
        If uiarmm.timel.states.Count = 0 Then Exit Sub
        Dim state As statec
        ' Steps to the next frame and wraps to the first after the last one; with no active frame,
        ' it starts at frame 0.
        If uiarmm.timel.act Is uiarmm.timel.emptys Then
            If uiarmm.timel.states.Count > 0 Then uiarmm.timel.act = uiarmm.timel.states(0)
        Else
            Dim i As Integer = uiarmm.timel.states.IndexOf(uiarmm.timel.act)
            i += 1
            i = If(i = uiarmm.timel.states.Count, 0, i)
            uiarmm.timel.act = uiarmm.timel.states(i)
        End If
        state = uiarmm.timel.act

        uiarmm.timel.curt = uiarmm.timel.act.t
        atend = False
        uiarmm.timel.nxt(Me, False)
        ' nxt may change the active frame while moving to curt, so the chosen frame is put back
        ' afterwards.
        uiarmm.timel.act = state
        refr()
    End Sub

    Public drag As drags
    Private Sub Panel1_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles timePanel.MouseDown, Panel2.MouseDown
        Dim ev As Point = e.Location
        drag.mode = -1
        drag.down = ev
        If sender Is timePanel Then
            ' On the timeline, a right click adds a frame at x (at least 3) on empty space or
            ' removes the frame under it. A left click on a frame selects it and starts a move
            ' (mode 1); on empty space it starts scrubbing (mode 2) and jumps there at once.
            Dim s As statec = uiarmm.timel.gets(ev.X)
            If e.Button = Windows.Forms.MouseButtons.Right Then
                Dim x As Integer = Math.Max(3, e.X)
                If s Is uiarmm.timel.emptys Then
                    uiarmm.timel.add(Me, x)
                Else
                    s.remove()
                End If
            Else
                If Not s Is uiarmm.timel.emptys Then
                    s.activate()
                    drag.mode = 1
                    drag.state = s
                Else
                    drag.mode = 2
                    Panel1_MouseMove(sender, e)

                End If
            End If
            uiarmm.timel.updtext(Me)
            refr()
        Else
            ' A press on the arm view stops playback, then looks for a handle of segments 0–3
            ' within 10 px (|dx|+|dy|) of the cursor. Every match overwrites the previous one, so
            ' the last segment and point checked wins. The mode is the handle index, 0 or 1, and a
            ' right button sets inv.
            If animatec Then animatec = False
            For a = 0 To 1
                For i = 0 To 3
                    Dim segm As segmentC = uiarmm.armmod.segments(i)
                    If Math.Abs(segm.pL(a).X - ev.X) + (Math.Abs(segm.pL(a).Y - ev.Y)) > 10 Then

                    Else
                        drag.segm = segm
                        drag.mode = a
                        drag.starttrn = segm.trn
                        drag.inv = (e.Button = Windows.Forms.MouseButtons.Right)
                    End If

                Next
            Next

        End If

    End Sub

    Private Sub Panel1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timePanel.MouseLeave, Panel2.MouseLeave
        ' Leaving or releasing either panel ends any drag, so a move over the other panel cannot
        ' carry on a drag started here.
        drag.mode = -1
    End Sub
    Private Sub Panel1_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles timePanel.MouseUp, Panel2.MouseUp
        drag.mode = -1
    End Sub
    Private Sub Panel1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles timePanel.MouseMove, Panel2.MouseMove
        ' On Panel2 any active drag maps to 3, so a joint drag with handle index 1 reaches the
        ' segment branch instead of the frame-move case. On the timeline, modes 1 and 2 pick their
        ' cases.
        Select Case If(sender Is Panel2 AndAlso drag.mode > -1, 3, drag.mode)
            Case 2
                'add or move time scrubber
                If e.X < 0 Or e.X > uiarmm.view(1).r.Width Then Exit Sub

                uiarmm.timel.curt = e.X * uiarmm.timel.x2t
                atend = False

                uiarmm.timel.nxt(Me, False)
            Case 1
                'move frame
                If (e.X < 3) Or (e.X > uiarmm.view(1).r.Width) Then Exit Sub
                drag.state.t = e.X * uiarmm.timel.x2t
                ' Re-sorting after changing t keeps the frames in time order as one is dragged
                ' past another.
                uiarmm.timel.sort()
                uiarmm.timel.updtext(Me)
                refr()
            ' Joint drag: the segment applies the drag from its stored start angle, and the result
            ' is saved into the active frame.
            Case Is > -1
                drag.now = e.Location
                drag.segm.drag(drag)
                uiarmm.armmod.upd()
                uiarmm.timel.act.save()
                uiarmm.timel.updtext(Me)
                refr()


        End Select
    End Sub

    Private Sub Panel2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles timePanel.Paint
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        uiarmm.timel.draw(Me, e.Graphics)

    End Sub

    Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel2.Paint
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        uiarmm.armmod.draw(e.Graphics)
    End Sub
    Public Sub focus() Implements hform.focus

    End Sub
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If animatec Then uiarmm.timel.nxt(Me, True)
    End Sub


    Private Sub playB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles playB.Click
        loopc = False
        animatec = True
        ' Play continues from the current time, and resets to 0 only if playback last ended.
        If atend Then uiarmm.timel.curt = 0 : atend = False
    End Sub

    Private Sub pauseB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles pauseB.Click
        animatec = False
    End Sub

    Private Sub loopB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles loopB.Click
        loopc = True
        animatec = True
        atend = False
    End Sub

    Private Sub restartB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles restartB.Click
        animatec = True
        loopc = False
        uiarmm.timel.curt = 0
        atend = False
    End Sub

    Private Sub clearB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clearB.Click
        ' Removes every frame; the active-frame reference is not changed here.
        uiarmm.timel.states.Clear()
        uiarmm.timel.updtext(Me)
        refr()
    End Sub
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try


            ' Polls the frame file's write time. When it differs from timel.filedate, the frames
            ' text is parsed again through the same handler as a text edit. Any error, such as a
            ' missing file, is ignored, so the timer keeps running.
            If uiarmm.timel.frmfile Is Nothing Then Exit Sub
            Dim a As Date = New IO.FileInfo(uiarmm.timel.frmfile).LastWriteTime
            If a <> uiarmm.timel.filedate Then
                TextBox1_TextChanged(Nothing, Nothing)
            End If
        Catch
        End Try
    End Sub

 End Class
