' Lets the user record a timing script. The digit keys 1 to 9 are bound to up to nine function
' blocks without arguments, and while recording each press logs the stopwatch time and that
' function's name in evntL. The list starts from the timed_task blocks already chained after mb.
' OK replaces all of those blocks with new timed_task blocks built from evntL, in list order. load
' must be called before keys and the clock work, because it wires the handlers and starts the 100
' ms timer.
Imports vpwidget

Public Class uiSync
    Implements hform

    Public Event hclose() Implements hform.hclose
    Private timer1 As New Timer
    Dim bus As Boolean
    Dim mapr As New Dictionary(Of Keys, String)
    Dim run As Boolean
    Dim sw As New Stopwatch
    Public Class evnt
        Public time As Integer
        Public what As String
        Public Sub New(t As Integer, w As String)
            time = t
            what = w
        End Sub
        ''' <summary>
        ''' Truncates to tenths of a second and right-aligns in five places, so time 1234 gives "
        ''' 1.2:what".
        ''' </summary>
        Public Function str() As String
            Return String.Format("{0,5:f1}:{1}", (time \ 100) / 10, what)
        End Function
    End Class

    Dim mb As blockC
    Public evntL As New List(Of evnt)
    Public Sub New(_mb As blockC)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim b As blockC
        mb = _mb
        b = mb.nB(0)
        Do While Not (b Is Nothing)
            If (b.l.clas = "block.timed_task") Then
                evntL.Add(New evnt(vpwidget.globals.vali(b.bParam(0).value), b.bParam(1).value))
            End If
            b = b.nB(0)
        Loop
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        close()
        Dim b As blockC
        Dim old As New List(Of blockC)
        If Not mb.nB(0) Is Nothing Then
            b = mb.nB(0)
            Do While Not b Is Nothing
                If b.l.clas = "block.timed_task" Then old.Add(b)
                b = b.nB(0)
            Loop
            ' Each timed task after mb is detached alone and removed before the chain is rebuilt
            ' from evntL; the other blocks, which evntL does not hold, stay and follow the new ones.
            For Each b In old
                action.newAttach(b).detach(True, True, Nothing).finish(False, False)
            Next
            Dim a As New addblockAct
            a.rmb(old, Nothing, Nothing).finish(True, False)
        End If

        b = mb
        Dim bn As blockC
        Dim i As Integer
        For i = 0 To evntL.Count - 1
            ' Each new block is created through drag and taken as its first foreground item. It is
            ' then inserted after the previous block, so the chain follows evntL order.
            drag.createfromlib(mlib.find("block.timed_task"), New Point(100, 100))
            bn = drag.fgndItems(0)
            action.insertb(bn, b, 0)
            bn.bParam(0).value = evntL(i).time.ToString
            bn.bParam(1).value = evntL(i).what
            ' The duration runs to the next event's time, or is 1000 for the last one: times 500
            ' and 1200 give durations 700 and 1000.
            bn.bParam(2).value = If(i = evntL.Count - 1, 1000, evntL(i + 1).time - evntL(i).time).ToString
            b = bn
        Next

        action.setmilestone()
        ' Tag must hold the gpSync parameter or CType throws; that parameter is refreshed only
        ' after the chain has been rebuilt.
        CType(Me.Tag, gpSync).newvalue("")
    End Sub
    Public Sub close() Implements hform.close
        timer1.Stop()
        MyBase.Close()
        RaiseEvent hclose()
    End Sub
    Public Sub load() Implements hform.load
        uiSync_Load(Nothing, Nothing)
        ' The form itself is never shown (its controls sit in the main window), so its KeyDown
        ' never fires: the keys are taken from the controls instead.
        For Each c As Control In recb.Parent.Controls
            AddHandler c.KeyDown, AddressOf uiSync_KeyDown
        Next
        timer1.Interval = 100
        AddHandler timer1.Tick, AddressOf Timer1_Tick
        timer1.Start()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles recb.Click
        ' Recording restarts the clock from zero and drops all earlier events, including those
        ' read from the blocks.
        run = True
        sw.Reset()
        sw.Start()
        evntL.Clear()
        upd()
    End Sub

    Private Sub stop_Click(sender As Object, e As EventArgs) Handles stopb.Click
        run = False
        timeT.Text = "0.0"
    End Sub

    Private Sub uiSync_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        If run Then
            If mapr.ContainsKey(e.KeyCode) Then
                ' A key is logged only while recording and only if mapr binds it; the elapsed
                ' milliseconds are stored as an Integer.
                evntL.Add(New evnt(sw.ElapsedMilliseconds, mapr(e.KeyCode)))
                upd()
            End If
        End If
    End Sub
    Public Sub upd()
        With eventT
            .SuspendLayout()
            Dim l As New List(Of String)
            For Each e In evntL
                l.Add(e.str)
            Next
            .Text = vpwidget.globals.joinc(l, vpwidget.globals.vbCrLF)
            .ResumeLayout()
        End With
    End Sub
    Private Sub uiSync_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim bus As Integer
        Dim k As Keys
        mapr.Clear()
        keymT.Clear()
        For Each be As blockC In gettop()
            If be.l.clas <> "block.function" Then Continue For
            If be.bParam(1).value.Split(" "c).Length > 1 Then Continue For '...without arguments
            bus += 1
            ' The nth accepted function gets key code 48+n, shown in keymT with the matching
            ' character, so at most nine functions are bound.
            k = 48 + bus
            mapr(CType(k, Keys)) = be.bParam(0).value
            keymT.Text &= String.Format("{0}:{1}{2}", vpwidget.globals.chr(48 + bus), be.bParam(0).value, vpwidget.globals.vbCrLF)
            If bus = 9 Then
                Exit For
            End If
        Next
        upd()
    End Sub
    Private Sub Timer1_Tick(sender As Object, e As EventArgs)
        If run Then
            ' Updates the clock display on each tick while recording; stopping resets the display
            ' to 0.0.
            timeT.Text = String.Format("{0:f1}", (sw.ElapsedMilliseconds \ 100) / 10)
        End If
    End Sub

    Private Sub clearb_Click(sender As Object, e As EventArgs) Handles clearb.Click
        evntL.Clear()
        upd()
    End Sub

    Public Sub focus() Implements hform.focus
    End Sub
End Class
