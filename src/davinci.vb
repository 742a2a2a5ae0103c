' Paints the block worksheet, keeps dynamic GUI blocks refreshed, and supplies a simulated
' two-motor robot runner. In drawC, a background thread polls every 150 ms and calls updateGui,
' which copies variable values into each GUI block's values dictionary; it then asks the sheet for
' a "dynamic" refresh. paint rebuilds the cached background when stalebgnd is set, draws queued
' dynamic parameters onto it, copies it to the screen, and draws each GUI block clipped to its
' rectangle. drawGuiBlocks can set stalebgnd, so a block that reports a change forces a background
' rebuild on the next paint. simC moves x, y and heading on its own thread every 50 ms, using the
' motor speeds given to setmotor.
Imports vpwidget
Imports vpwidget.globals
Imports GUIBase
Imports System.Threading

Partial Public Class drawC
    ''' <summary>
    ''' Cached background bitmap that starts as 1x1; paint draws it first and puts GUI blocks and
    ''' the drag overlay over it.
    ''' </summary>
    Public gfxBgnd As Image = New Bitmap(1, 1) '              #init bgnd image
    Public drawdyn As Boolean
    Public drawPausedParams As New List(Of param)
    Public drawr As Rectangle = Nothing, wsheetclip As Rectangle = Nothing, libclip As Rectangle = Nothing, sheetlibclip As Rectangle = Nothing
    ''' <summary>
    ''' Created with each instance and started by the constructor; it runs updateGuiLoop until
    ''' extd.running turns false.
    ''' </summary>
    Private guiThread As Thread = New Thread(AddressOf updateGuiLoop)
    ''' <summary>
    ''' Set by drawGuiBlocks when a block's drawDynamic returns True; paint calls updateBgnd and
    ''' clears it before drawing the background.
    ''' </summary>
    Public stalebgnd As Boolean                             'need to redraw bgnd
    Private oldp As Integer
    Public Sub drawPaused(g As Graphics)
        Try
            ' Exceptions are swallowed, so a failing parameter ends this pass without breaking the
            ' caller's paint.
            For Each par In drawPausedParams
                If par IsNot Nothing Then par.drawPaused(g)
            Next
        Catch e As Exception

        End Try
    End Sub
    Public Sub New()
        ' Like the autosave thread, it must not keep the process alive once the window is gone.
        guiThread.IsBackground = True
        guiThread.Start()
    End Sub
    Private Sub updateGuiLoop()
        Thread.Sleep(2000)
        While (extd.running)
            Thread.Sleep(150)
            If (extd.paused = 0 OrElse extd.paused <> oldp) Then
                If (_blks IsNot Nothing) Then
                    Try
                        ' A refresh is requested only when updateGui reports a change or dynamic
                        ' parameters are queued, so an idle sheet is not repainted every 150 ms;
                        ' swallowed exceptions keep the loop alive.
                        If (extd.stresult > 0) Then
                            If updateGui() OrElse dynamicParameters.Count > 0 Then
                                sheet.dorefresh("dynamic", False)
                            End If
                        End If
                    Catch
                    End Try
                End If
            End If
        End While
    End Sub
#If Not minlib Then
    Public Function updateGui() As Boolean
        Dim res As Boolean, errmsg As String = "", failedguis As New List(Of gui)
        For Each g As gui In New blksgui
            Try
                With g
                    ' Keys are copied into a new list because the loop assigns into .values, and
                    ' changing a Dictionary while enumerating its Keys would throw.
                    For Each vl In New List(Of String)(.values.Keys)
                        ' For varlist the parameter holds comma-separated variable names, and each
                        ' is resolved and rejoined; e.g. "a,b" with a=3 and b missing gives "3,0".
                        If vl = "varlist" Then
                            Dim svl As New List(Of String)
                            For Each c In (DirectCast(.myblock, blockC).paramNamed(vl).value.Split(","))
                                If d.connected Then
                                    Dim e As extch = d.dat.lookup(c, False)
                                    svl.Add(If(e IsNot Nothing, e.getint(), 0).ToString)
                                Else
                                    svl.Add(If(varCache.ContainsKey(c), varCache(c), "0"))
                                End If
                            Next
                            .values(vl) = joinc(svl, ",")
                        Else
                            ' Other keys name a parameter whose value is one variable name, stored
                            ' as an integer or 0 when not found; keys with no such parameter keep
                            ' their old value.
                            Dim p As param = DirectCast(.myblock, blockC).paramNamed(vl)
                            If p IsNot Nothing Then
                                Dim c = p.value
                                If d.connected Then
                                    Dim e As extch = d.dat.lookup(c, False)
                                    .values(vl) = If(e IsNot Nothing, e.getint(), 0)
                                Else
                                    .values(vl) = If(varCache.ContainsKey(c), vali(varCache(c)), 0)
                                End If
                            End If
                        End If
                    Next
                End With
                ' res becomes True if any GUI reports a change, which tells the poll loop to
                ' refresh.
                If g.updateDynamic Then res = True
            Catch ex As Exception
                ' A failing GUI does not stop the others; afterwards its block's cgui is cleared,
                ' and all messages are reported in a single errmsg call.
                failedguis.Add(g)
                errmsg &= "Problem with dynamic block:" & g.name & ":" & ex.Message & vbCrLf
            End Try
        Next
        If errmsg <> "" Then
            For Each b In failedguis
                DirectCast(b.myblock, blockC).cgui = Nothing
            Next
            extd.errmsg(Nothing, errmsg, "")
        End If
        Return res
    End Function
#End If
    Public Sub paint(ByVal g As System.Drawing.Graphics)
#If Not minlib Then
        ' Blocks are switched to "run" or "stop" by d.connected only when extd.paused has changed
        ' since the last paint.
        If (oldconnect <> extd.paused) Then
            oldconnect = extd.paused
            For Each b In _blks
                If (b.cgui IsNot Nothing) Then
                    b.cgui.changeState(If(d.connected, "run", "stop"))
                End If
            Next
        End If
#End If
        Try
            ' The background is rebuilt at most once per paint, before dynamic parameters are
            ' drawn onto it.
            If (stalebgnd) Then
                updateBgnd()
                stalebgnd = False
            End If
#If Not minlib Then
            If dynamicParameters.Count > 0 Then drawDynamicParametersOnBgnd()
            g.DrawImage(gfxBgnd, 0, 0)
            ' Each GUI block first gets the worksheet clip; drawGuiBlocks intersects it with the
            ' block's own rectangle and resets it afterwards.
            For Each dg As gui In New blksgui
                g.SetClip(wsheetclip)
                drawGuiBlocks(g, dg)
            Next
#End If
            ' drag.draw runs last and without a clip, so the dragged item is drawn over everything
            ' else.
            g.ResetClip()
            drag.draw(g)
        Catch exc As Exception

        End Try
    End Sub

#If Not minlib Then
    Private Sub drawDynamicParametersOnBgnd()
        Dim bg As Graphics = Graphics.FromImage(drw.gfxBgnd)
        ' The queue is copied and cleared before drawing, so each queued parameter is drawn once
        ' and the queue starts empty for the next paint.
        Dim vps As New List(Of visualParam)
        vps.AddRange(dynamicParameters)
        dynamicParameters.Clear()
        For Each vp In vps
            vp.drawdynamic(bg)
        Next
    End Sub
    Public Sub drawGuiBlocks(g As Graphics, p As gui)
        Dim oldclip As Rectangle = Nothing
        Try
            oldclip.X = p.rect.X
            oldclip.Width = p.rect.Right - oldclip.X
            oldclip.Y = p.rect.Y
            oldclip.Height = p.rect.Height
            g.SetClip(oldclip, System.Drawing.Drawing2D.CombineMode.Intersect)
            ' A True result marks the background stale, so the next paint rebuilds it.
            If p.drawDynamic(g) Then stalebgnd = True
        Catch e As Exception

        End Try
        g.ResetClip()
    End Sub
#End If
    Public Shared ty% = 16
    ''' <summary>
    ''' Draws only top-level blocks (no prevB and no myContainer) and skips any listed in extb; a
    ''' Nothing extb excludes none. Blocks with a cgui are drawn after the rest so they stay in
    ''' front.
    ''' </summary>
    Public Sub drawcode(g As Graphics, exbb As blockC, extb As List(Of blockC)) 'draw rest of blocks - but first draw blocks in from of others,
        'note: dynamic gui blocks are not drawn in code so management of which blocks are in the foreground is here:
        If extb Is Nothing Then
            Dim guiextb As New List(Of blockC)
            For Each b As blockC In _blks
                If b.prevB Is Nothing AndAlso b.myContainer Is Nothing Then
                    If b.cgui IsNot Nothing Then
                        guiextb.Add(b)
                    Else
                        b.draw(g, sheet.X, sheet.Y, exbb)
                    End If
                End If
            Next
            For Each gb As blockC In guiextb
                gb.draw(g, sheet.X, sheet.Y, exbb)
            Next
        Else
            Dim guiextb As New List(Of blockC)
            For Each b As blockC In _blks
                If b.prevB Is Nothing AndAlso b.myContainer Is Nothing AndAlso extb.IndexOf(b) = -1 Then
                    If b.cgui IsNot Nothing Then
                        guiextb.Add(b)
                    Else
                        b.draw(g, sheet.X, sheet.Y, exbb)
                    End If
                End If
            Next
            For Each gb As blockC In guiextb
                gb.draw(g, sheet.X, sheet.Y, exbb)
            Next
        End If
    End Sub
End Class
''' <summary>
''' connect ignores its arguments and starts onestep on a new thread, which moves the robot until
''' close clears run.
''' </summary>
Public Class simC
    Inherits runC
    Private ml, mr As Int32
    Dim turnN As Int32, turnA As Single
    Private th As Thread
    Private run As Boolean = True, isc As Boolean
    Public Overrides Sub close()
        run = False
        isc = False
    End Sub
    Public Overrides Sub connect(ByVal c As String, cvar As Dictionary(Of String, String))
        th = New Thread(AddressOf onestep)
        th.Start()
    End Sub
    ''' <summary>
    ''' Resets position, motors, heading and any pending turn; run and the thread are left as they
    ''' are.
    ''' </summary>
    Public Overrides Sub init()
        x = 0
        y = 0
        ml = 0
        mr = 0
        dir = 0
        turnN = 0
    End Sub
    ''' <summary>
    ''' Only pt selects the result: 0 gives x, 1 gives y and anything else 0; tp and op are ignored.
    ''' </summary>
    Public Overrides Function getval(ByVal pt As Int32, ByVal tp As Int32, ByVal op As Int32) As Int32
        Select Case pt
            Case 0
                Return x
            Case 1
                Return y
            Case Else
                Return 0
        End Select
    End Function
    Public Overrides Sub setmotor(ByVal _ml As Int32, ByVal _mr As Int32)
        ml = _ml
        mr = _mr
    End Sub
    ''' <summary>
    ''' Splits a turn into 50 ms steps of at most sp*2/6000 radians. E.g. deg 90 and sp 300 give tm
    ''' 0.1, rad 1.5708, turnN 16, turnA about 0.0982 and a return of 750 ms. sp 0 makes CInt
    ''' overflow and throw, and a negative deg gives a negative turnA, turning the other way.
    ''' </summary>
    Public Overrides Function getmsturn(ByVal deg As Int32, ByVal sp As Int32) As Integer
        'we need to divide movement into chunk
        Dim tm As Double = (sp * 2) / 6000.0, rad As Double = deg / (180) * Math.PI
        turnN = Math.Abs(CInt(rad / tm))
        turnA = rad / turnN
        Return (turnN - 1) * 50
    End Function
    Public Sub onestep()
        Dim turn As Single
        isc = True
        While run
            ' With no pending chunked turn, the heading changes by the motor difference over 6000
            ' each step; while turnN counts down, the fixed turnA is used instead.
            turn = (ml - mr) / 6000.0
            If turnN > 0 Then
                turnN -= 1
                turn = turnA
            End If
            dir += turn
            ' Each step moves ml+mr along the new heading, which is in radians as Math.Cos and
            ' Math.Sin expect.
            Dim dirl As Single = ml + mr, dx As Single = (Math.Cos(dir)) * dirl, dy As Single = (Math.Sin(dir)) * dirl
            x += dx
            y += dy
            Thread.Sleep(50)
        End While
        ' isc is True only while the loop runs, and that is what isconnected reports.
        isc = False
    End Sub
    Public Overrides Function isconnected() As Boolean
        Return isc
    End Function
    Public Overrides Sub sound(ByVal freq As Integer, ByVal dur As Integer)
        ' Console.Beep throws ArgumentOutOfRangeException for frequencies outside 37 to 32767 Hz.
        Console.Beep(freq, dur)
    End Sub
End Class
