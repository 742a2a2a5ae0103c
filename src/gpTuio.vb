' Polls a TUIO listener on port 3333 and mirrors configured tracked objects into named variables.
' Each row, parsed from text such as "id=name,name,name", holds an id, three variable names and
' the three values last seen for that id. tuirows keeps the row list, creates the shared listener
' on first use and passes each changed value with its name to d.dat.send. gpTuio runs that poll on
' a worker thread between activate and deactivate, redrawing whenever anything changed, and draws
' the rows as lines of text on a yellow box.
Imports TUIO
Imports vpwidget

Public Class tuirow
    Public id As Integer
    Public v(2) As Integer
    Public s(2) As String
    Public Sub New(ByVal t As String)
        Dim m As System.Text.RegularExpressions.Match
        ' Greedy groups split at the last '=' and the last two commas, so "5=a,b,c,d" gives id 5
        ' and names "a,b", "c", "d". With no match, id stays 0 and s stays Nothing, which the
        ' tuirows setter uses to drop the row.
        m = System.Text.RegularExpressions.Regex.Match(t, "(.+)=(.+),(.+),(.+)")
        If m.Success Then
            id = vali(m.Groups(1).Value)
            s(0) = m.Groups(2).Value
            s(1) = m.Groups(3).Value
            s(2) = m.Groups(4).Value
        End If
    End Sub

    Public Function str() As String
        ' Shows the current values rather than the names, e.g. "5=10,20,30".
        Return String.Format("{0}={1},{2},{3}", id, v(0), v(1), v(2))
    End Function
End Class
Public Class tuirows
    Public all As New List(Of tuirow)
    ''' <summary>
    ''' Shared by every tuirows instance, so one listener serves all widgets; gpTuio.monitor stops
    ''' and clears it only once the host stops running.
    ''' </summary>
    Public Shared client As TuioLib = Nothing
    Shared clientn As Integer = 0
    Public Function update() As Boolean
        If client Is Nothing Then
            client = New TuioLib(3333)
            clientn = clientn + 1
        End If
        Dim changed As Boolean
        Dim i As Integer
        Dim v(2) As Integer
        For Each r In all
            client.update(r.id, v(0), v(1), v(2))
            ' When any one of the three values differs from the previous poll, all three are
            ' stored and sent, not just the one that changed.
            If r.v(0) = v(0) And r.v(1) = v(1) And r.v(2) = v(2) Then
            Else
                changed = True
                For i = 0 To 2
                    r.v(i) = v(i)
                    d.dat.send(r.s(i), r.v(i))
                Next
            End If
        Next
        Return changed
    End Function
    Public Sub measure(ByRef w As Integer, ByRef h As Integer)
        ' One 18-pixel line per row, at least 18 high even with no rows; the width is that of the
        ' widest formatted row, at least 18.
        h = Math.Max(18, all.Count * 18)
        w = 18
        For Each r In all
            w = Math.Max(w, extd.MeasureString(r.str, vplib.Globals.bbfont).Width)
        Next
    End Sub
    Public Sub draw(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
        For Each r In all
            g.DrawString(r.str, vplib.Globals.bbfont, Brushes.Black, x, y)
            y += 18
        Next
    End Sub
    Public Property str() As String
        Get
            ' Only each row's names are joined, so two rows give "a,b,c;d,e,f", with no ids.
            Dim l As New List(Of String)
            For Each r In all
                l.Add(joind(r.s, ","))
            Next
            Return joinc(l, ";")
        End Get
        Set(ByVal value As String)
            Dim p As String, l As New List(Of tuirow)
            ' A part that fails the pattern (an empty string, a trailing ';') gives no row. The rows
            ' are built apart and then swapped in, as the poller may be walking the old list.
            For Each p In value.Split(";"c)
                l.Add(New tuirow(p))
            Next
            ' Rows whose text failed the pattern still have s(0) Nothing.
            l.RemoveAll(Function(r) r.s(0) Is Nothing)
            all = l
        End Set
    End Property
End Class

Public Class gpTuio
    Inherits visualParam

    Public all As New tuirows
    Dim vm As String = "Server not started"
    Dim tx As Integer
    Dim ty As Integer
    Dim active As Boolean
    Dim ww As System.Threading.Thread
    ''' <summary>
    ''' Polls every 50 ms while the host runs and this widget is active. Plain deactivation leaves
    ''' the shared listener open for other widgets.
    ''' </summary>
    Private Sub monitor()
        Dim v(3) As Integer
        While extd.running And active
            System.Threading.Thread.Sleep(50)
            If all.update() Then
                drawme()
            End If
        End While
        Try
            If Not extd.running AndAlso Not tuirows.client Is Nothing Then
                tuirows.client.stop()
                tuirows.client = Nothing
            End If
        Catch

        End Try
    End Sub

    Public Overrides Sub getcode(ByRef c2 As String, ByRef rval As String)
        rval = all.str
    End Sub
    Public Overrides Function getvar() As String()
        Dim l As New List(Of String)
        ' Each row adds its three names, so the result holds three entries per row.
        For Each r In all.all
            l.AddRange(r.s)
        Next
        Return l.ToArray
    End Function
    Public Overrides Function liveEdit() As Boolean
        Return True
    End Function
    Public Overrides Function createMyForm() As hform
        Return New uiTuio
    End Function
    Public Overrides Sub draw(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
        ' Kept because drawdynamic is called without coordinates.
        tx = x
        ty = y
        drawdynamic(g)
    End Sub
    Public Overrides Sub drawdynamic(ByVal g As Graphics)
        ' A 19x19 size is filled as a plain square without measuring; otherwise the size is
        ' recomputed from the rows first so the background covers every line.
        If size.Width = 19 And size.Height = 19 Then
            g.FillRectangle(Brushes.Yellow, tx, ty, size.Width, size.Height)
            Return
        End If
        all.measure(size.Width, size.Height)
        g.FillRectangle(Brushes.Yellow, tx, ty, size.Width, size.Height)
        all.draw(g, tx, ty)
    End Sub
    Public Overrides Sub setvalue(ByVal newvalue As String)
        all.str = newvalue
        value = newvalue
    End Sub
    Public Overrides Sub measure()
        all.measure(size.Width, size.Height)
    End Sub
    Public Sub New()
    End Sub
    Public Overrides Sub activate()
        ' Set before the thread starts so its loop does not exit at once.
        active = True
        ww = New Threading.Thread(AddressOf monitor)
        ww.Start()
    End Sub
    Public Overrides Sub deactivate()
        ' The worker exits after its current 50 ms sleep.
        active = False
    End Sub

End Class
