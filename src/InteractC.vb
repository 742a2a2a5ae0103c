' Opens a dialog for driving a connected robot by hand and turns those manual commands into a text
' script that can be inserted as program blocks. run connects through a progress dialog, and on
' success didconnect opens the form and refreshes the sensor panel every 500 ms. Each motion or
' sound button goes through docmd, which acts on the robot and appends a token such as fw100 to
' scriptT. insertB_Click later parses those tokens into a chain of attached blocks on the sheet.
Imports System.Text.RegularExpressions
Imports vpwidget
Public Class InteractC : Implements hform
    ''' <summary>
    ''' Shared so the speed, frequency and time fields keep their last values between dialogs:
    ''' FormClosing stores them and InteractC_Load puts them back.
    ''' </summary>
    Shared oldspd As Integer = 500
    Shared oldfreq As Integer = 440
    Shared oldmmtime As Integer = 10
    Shared oldtim As Integer = 1000

    Public Event hclose() Implements vpwidget.hform.hclose
    Sub close() Implements vpwidget.hform.close
        ' the sensor display stops with the dialog (under Mono its panel is still painted once closed)
        timer1.Stop()
        MyBase.Close()
        RaiseEvent hclose()
    End Sub
    Sub load() Implements hform.load
        InteractC_Load(Nothing, Nothing)
    End Sub

    Private WithEvents mpanel As NonFlickerPanel
    Public Shared Sub run()
        ' The connection runs through ProgressD with a 15000 limit, and didconnect then receives
        ' its result code.
        ProgressD.run(vplib.Globals.md, "Connect to device", 15000, AddressOf doconnect, mm.geth(), AddressOf didconnect)
    End Sub

    Private Shared Function doconnect() As Boolean
        d.hw = curhw.name
        Return emu.getBot(curhw.runtype, True, False)
    End Function

    Private Shared Sub didconnect(ByRef res As Integer)
        ' Only a result of 1 opens the dialog; any other code leaves it closed.
        If res <> 1 Then Return
        Using f As New InteractC
            emu.bot.updatesensors()
            mm.showdialog2(f)
            f.timer1.Interval = 500
            AddHandler f.timer1.Tick, AddressOf f.updSensor
            f.timer1.Start()
        End Using
    End Sub

    Private Sub updSensor(ByVal sender As Object, ByVal e As EventArgs)
        mpanel.Refresh()
    End Sub

    Private Sub mpanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles mpanel.Paint
        emu.bot.paint(e.Graphics, Me.Font)
    End Sub

    Private moveL As New List(Of movet)
    Private curm As Integer
    Private tmr As New Timer

    Private Sub mvdone(ByVal sender As Object, ByVal e As EventArgs)
        If sender IsNot Nothing Then
            curm += 1
            If curm >= moveL.Count Then
                tmr.Stop()
                ' The tick after the last queued move stops the timer and sets both motors to 0.
                emu.bot.setmotor(0, 0)
                Return
            End If
        End If
        ' A direct call passes Nothing and starts move curm without advancing, while a tick from
        ' tmr first advances to the next move.
        With moveL(curm)
            emu.bot.setmotor(.ml, .mr)
            tmr.Interval = .tm
            tmr.Start()
        End With
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        DialogResult = Windows.Forms.DialogResult.OK
        close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        close()
    End Sub
    Private Class movet
        ''' <summary>
        ''' ml and mr hold the signed motor values and tm holds the timer interval for this move.
        ''' </summary>
        Public tm, ml, mr As Integer
        Public Sub New(ByVal _l As Integer, ByVal _r As Integer, ByVal _t As Integer)
            ml = _l
            mr = _r
            tm = _t
        End Sub
    End Class
    Private Sub mv(ByVal lm As Integer, ByVal rm As Integer)
        ' Speed is clamped to -1000..1000 and time to 10..10000. For example, Left at speed 500
        ' queues movet(-500, 500, tm).
        Dim s As Integer = inrange(vali(speed.Text), -1000, 1000)
        Dim tm As Integer = inrange(vali(time.Text), 10, 10000)
        If lm = 0 Then
            Try
                tmr.Stop()
                ' Setting curm to the list length marks the queue as finished, so a later move
                ' added while interruptC is checked gets index Count-1 = curm and starts at once.
                curm = moveL.Count
                emu.bot.setmotor(lm, rm)
            Catch ex As Exception

            End Try
        Else
            moveL.Add(New movet(lm * s, rm * s, tm))
            If Not interruptC.Checked Then
                ' When interruptC is unchecked, the new move starts immediately and any moves
                ' still queued are skipped.
                curm = moveL.Count - 1
                mvdone(Nothing, Nothing)
            Else
                ' When interruptC is checked, a new move starts only if the queue has already run
                ' out. Otherwise it waits for mvdone to reach it.
                If moveL.Count - 1 = curm Then mvdone(Nothing, Nothing)
            End If
        End If
    End Sub

    Private Sub InteractC_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The robot is stopped before the field values are saved for the next dialog.
        mv(0, 0)
        oldspd = vali(speed.Text)
        oldfreq = vali(freq.Text)
        oldtim = vali(time.Text)
        oldmmtime = vali(timemm.Text)
    End Sub

    Private Sub addsc(ByVal t As String)
        scriptT.Text &= t
    End Sub

    ''' <summary>
    ''' Starts at 500, so a cs token is written only when the speed field differs from the last
    ''' speed written.
    ''' </summary>
    Private spd As Integer = 500  'Last speed command
    Private Sub addsc2(ByVal t As String)
        Dim s2 As Integer = vali(speed.Text)
        If s2 <> spd Then
            addsc("cs" & s2)
            spd = s2
        End If
        ' Concatenation binds looser than integer division, so time 1000 with timemm 10 appends
        ' "fw100". A timemm of 0 counts as 1.
        addsc(t & vali(time.Text) \ If(vali(timemm.Text) = 0, 1, vali(timemm.Text)))
    End Sub
    Private Sub docmd(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim val As Integer
            ' Dispatch is by button caption, so changing a caption stops its button from working.
            ' Exceptions from the robot calls are swallowed.
            Select Case CType(sender, Button).Text
                Case "Forward"
                    mv(1, 1)
                    addsc2("fw")
                Case "Backward"
                    mv(-1, -1)
                    addsc2("bk")
                Case "Left"
                    mv(-1, 1)
                    addsc2("lt")
                Case "Right"
                    mv(1, -1)
                    addsc2("rt")
                Case "Stop"
                    mv(0, 0)
                Case "Beep"
                    val = vali(freq.Text)
                    emu.bot.sound(val, 250)
                    addsc("bp" & val)
                Case "Set servo 1"
                    val = inrange(vali(action1T.Text), -1000, 1000)
                    emu.bot.servo(0, val)
                    addsc("ss" & val)
                Case "Set servo 2"
                    val = inrange(vali(action2T.Text), -1000, 1000)
                    emu.bot.servo(1, val)
                    addsc("ss" & val)
                Case "Set Motor A"
                    val = inrange(vali(action1T.Text), -1000, 1000)
                    ' Writes an ss token just as the servo buttons do.
                    emu.bot.servo(50, val)
                    addsc("ss" & val)
            End Select
        Catch ex As Exception

        End Try
    End Sub
    Private Sub InteractC_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If d.name = "NXT" Then
            ' The caption is renamed so that docmd's "Set Motor A" case handles this button.
            action1B.Text = "Set Motor A"
            action2B.Visible = False
            action2T.Visible = False
        End If
        AddHandler Button1.Click, AddressOf Me.docmd
        AddHandler Button2.Click, AddressOf Me.docmd
        AddHandler beepB.Click, AddressOf Me.docmd
        AddHandler Button4.Click, AddressOf Me.docmd
        AddHandler Button5.Click, AddressOf Me.docmd
        AddHandler Button6.Click, AddressOf Me.docmd
        AddHandler action1B.Click, AddressOf Me.docmd
        AddHandler action2B.Click, AddressOf Me.docmd
        ' Each tick of tmr advances the move queue through mvdone.
        AddHandler tmr.Tick, AddressOf Me.mvdone

        emu.bot.init()
        speed.Text = oldspd.ToString
        freq.Text = oldfreq.ToString
        time.Text = oldtim.ToString
        timemm.Text = oldmmtime.ToString
    End Sub
   
    Private Sub insertB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles insertB.Click
        'break script down into moves, sets
        Dim op As String
        Dim pnum, vnum As Integer
        Dim cur As blockC = Nothing
        Dim val As String
        Dim vals As String = ""
        sheet.selclear()
        ' Tokens are lowercase letters followed by a signed integer with no separator. For
        ' example, "cs300fw100" yields cs/300 and then fw/100.
        For Each m As Match In Regex.Matches(scriptT.Text, "([a-z]+)(-?\d+)")
            val = m.Groups(2).Value
            pnum = 0
            vnum = 0
            Console.Out.WriteLine(m.Groups(1).Value & "-" & m.Groups(2).Value)
            Select Case m.Groups(1).Value
                ' pnum is the parameter that takes the token's number, and vnum, when nonzero, is
                ' the parameter that takes vals.
                Case "fw" : op = "motion.motor.mm" : vnum = 1 : vals = "0"
                Case "bk" : op = "motion.motor.mm" : vnum = 1 : vals = "180"
                Case "lt" : op = "motion.motor.turn" : vnum = 1 : vals = "left"
                Case "rt" : op = "motion.motor.turn" : vnum = 1 : vals = "right"
                Case "bp" : op = "sound.play_tone" : vnum = 1 : vals = "250"
                Case "cs" : op = "motion.motor.set_cruise"
                ' For ss, the token's number goes into parameter 1, and parameter 0 is set to "8".
                Case "ss" : op = "motion.servo.set_pos" : pnum = 0 : vnum = 1 : vals = val : val = "8"
                ' Unknown tokens add no block.
                Case Else : Continue For
            End Select
            If cur Is Nothing Then
                ' The first block is created at the sheet's centre. Each later block is attached
                ' to the block created before it, so the script becomes one chain in token order.
                selected.Add(action.createmoveattach(mlib.find(op)(True, dom, False), New Point(100, 100), New Point(sheet.Width \ 2 - sheet.X, sheet.Height \ 2 - sheet.Y)))
            Else
                drag.createfromlib(mlib.find(op), New Point(100, 100))
                action.attachblock2(selected(0), cur)
            End If
            cur = selected(0)
            ' set as a typed value is, so a visual parameter (the turn's angle) shows it too
            cur.bParam(pnum).setcode(Nothing, val)
            If vnum > 0 Then cur.bParam(vnum).setcode(Nothing, vals)
        Next
        ' Once the whole chain is built, a single milestone is recorded and the sheet is redrawn.
        action.setmilestone()
        drag.clear()
        drw.stalebgnd = True
        sheet.dorefresh("added", True)
    End Sub

    Private Sub clearB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clearB.Click
        scriptT.Text = ""
    End Sub

    ''' <summary>
    ''' Drives the sensor panel refresh, and close stops it.
    ''' </summary>
    Private timer1 As New Timer
     
  
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mpanel = New NonFlickerPanel(Panel1)
    End Sub
     
    Public Sub focus() Implements hform.focus

    End Sub
End Class
