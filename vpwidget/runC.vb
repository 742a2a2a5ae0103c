Imports System.Text

Namespace vpwidget
    ''' <summary>
    ''' A robot runner: what the emulator drives. The base class has no robot behind it; the
    ''' program's runners (and compilerC.getrunner) override what they support.
    ''' </summary>
    Public Class runC
        Public Event problem(ByVal b As Object, ByVal e As String)
        Public sensors As New List(Of sensorc)
        Public motorcruise As Integer
        Public movec As Integer
        Public turnc As Integer
        Public brake As Boolean
        ''' <summary>heading in radians</summary>
        Public dir As Double
        Public x As Double
        Public y As Double
        Public type As Integer
        Protected ml0, mr0 As Integer
        Protected servos As New Dictionary(Of Integer, Integer)
        Protected color As Color = Color.Black

        ''' <summary>
        ''' Reports a problem of block b (Nothing if none) to whoever handles problem.
        ''' </summary>
        Public Sub setProblem(ByVal b As Object, ByVal e As String)
            RaiseEvent problem(b, e)
        End Sub

        ''' <summary>
        ''' Draws the runner's state: motors, servos, colour and sensors (read anew).
        ''' </summary>
        Public Sub paint(ByVal g As Graphics, ByVal f As Font)
            updatesensors()
            Dim l As New List(Of String)
            l.Add(String.Format("motors: {0}, {1}", ml0, mr0))
            For Each kv In servos
                l.Add(String.Format("servo {0}: {1}", kv.Key, kv.Value))
            Next
            For Each s As sensorc In sensors
                l.Add(String.Format("{0}: {1}", s.label, s.val))
            Next
            Dim yy As Single = 0
            For Each s As String In l
                g.DrawString(s, f, Brushes.Black, 0, yy)
                yy += f.GetHeight(g)
            Next
            Using b As New SolidBrush(color)
                g.FillRectangle(b, 0, yy + 2, 12, 12)
            End Using
        End Sub

        Public Overridable Sub sendInts(ByVal v As Integer())
        End Sub

        Public Overridable Sub servo(ByVal n As Integer, ByVal v As Integer)
            servos(n) = v
        End Sub

        Public Sub setcolor(ByVal r As Integer, ByVal g As Integer, ByVal b As Integer)
            color = Color.FromArgb(Math.Max(0, Math.Min(255, r)), Math.Max(0, Math.Min(255, g)), Math.Max(0, Math.Min(255, b)))
        End Sub

        ''' <summary>
        ''' Applies a changed motorcruise to motors that are running straight.
        ''' </summary>
        Public Sub updcruise()
            If ml0 <> 0 AndAlso ml0 = mr0 Then setmotor(Math.Sign(ml0) * motorcruise, Math.Sign(mr0) * motorcruise)
        End Sub

        Public Overridable Sub connect(ByVal c As String, ByVal cvar As Dictionary(Of String, String))
        End Sub

        Public Overridable Sub init()
            setmotor(0, 0)
        End Sub

        Public Overridable Function moveturn(ByVal mm As Integer, ByVal turn As Integer) As Boolean
            Return False
        End Function

        Public Overridable Function turn(ByVal deg As Integer) As Boolean
            Return False
        End Function

        Public Overridable Sub setmotor(ByVal ml As Integer, ByVal mr As Integer)
            ml0 = ml
            mr0 = mr
        End Sub

        Public Overridable Sub setmotor2(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer)
        End Sub

        Public Overridable Function getval(ByVal pt As Integer, ByVal tp As Integer, ByVal op As Integer) As Integer
            Return 0
        End Function

        Public Overridable Sub sound(ByVal freq As Integer, ByVal dur As Integer)
        End Sub

        Public Overridable Sub close()
        End Sub

        Public Overridable Sub updatesensors()
        End Sub

        ''' <summary>
        ''' Milliseconds a turn of deg takes at speed sp; 0 when the runner does not know.
        ''' </summary>
        Public Overridable Function getmsturn(ByVal deg As Integer, ByVal sp As Integer) As Integer
            Return 0
        End Function

        Public Overridable Function isconnected() As Boolean
            Return False
        End Function
    End Class

    ''' <summary>
    ''' A sensor of a runner: a label, its last value and the object behind it.
    ''' </summary>
    Public Class sensorc
        Public obj As Object
        Public label As String
        Public val As String = ""

        Public Sub New(ByVal name As String, ByVal obj As Object)
            Me.label = name
            Me.obj = obj
        End Sub
    End Class

    ''' <summary>
    ''' The link to a device. The base class is the link when no device is connected: it sends
    ''' nothing and receives nothing.
    ''' </summary>
    Public Class U_com
        Public myd As compilerC
        Protected rxq As New Queue(Of Integer)
        Protected txbuf As New StringBuilder
        Protected nrx, ntx As Long

        ''' <summary>
        ''' Bytes sent and received since the stream was initialised; b also resets the counts.
        ''' </summary>
        Public Function getIOStats(ByVal b As Boolean) As String
            Dim s As String = String.Format("tx={0},rx={1}", ntx, nrx)
            If b Then ntx = 0 : nrx = 0
            Return s
        End Function

        Public Overridable Sub Close()
        End Sub

        Public Overridable Sub InitStream()
            SyncLock rxq
                rxq.Clear()
            End SyncLock
            SyncLock txbuf
                txbuf.Clear()
            End SyncLock
            ntx = 0 : nrx = 0
        End Sub

        ''' <summary>
        ''' A character typed into the terminal, for the device to read.
        ''' </summary>
        Friend Overridable Sub rxchar(ByVal c As Integer)
            SyncLock rxq
                rxq.Enqueue(c)
            End SyncLock
        End Sub

        ''' <summary>
        ''' What the device wrote to the terminal, from position idx on.
        ''' </summary>
        Friend Overridable Function terminaltext(ByVal idx As Integer) As String
            SyncLock txbuf
                If idx < 0 Then idx = 0
                If idx >= txbuf.Length Then Return ""
                Return txbuf.ToString(idx, txbuf.Length - idx)
            End SyncLock
        End Function
    End Class

    ''' <summary>
    ''' The simulated serial link of the emulator: the program's terminal output goes to the
    ''' terminal buffer, terminal input is read from the receive queue.
    ''' </summary>
    Public Class simulateC
        Inherits U_com

        Public Sub tx(ByVal s As String)
            If s Is Nothing Then Return
            SyncLock txbuf
                txbuf.Append(s)
            End SyncLock
            ntx += s.Length
        End Sub

        ''' <summary>
        ''' Reads a line of input (up to CR or LF). done is polled while waiting and ends the wait
        ''' when it returns True; the result is then False and s is left as read so far.
        ''' </summary>
        Public Function strin(ByRef s As String, ByVal done As endpauseD) As Boolean
            Dim sb As New StringBuilder
            Do
                Dim c As Integer = charin()
                If c = -1 Then
                    If done IsNot Nothing AndAlso done() Then s = sb.ToString : Return False
                    If done Is Nothing Then Threading.Thread.Sleep(100)
                    Continue Do
                End If
                If c = 13 Or c = 10 Then
                    If sb.Length = 0 And c = 10 Then Continue Do
                    Exit Do
                End If
                sb.Append(ChrW(c))
            Loop
            s = sb.ToString
            Return True
        End Function

        ''' <summary>
        ''' The next received character, -1 if none.
        ''' </summary>
        Public Function charin() As Integer
            SyncLock rxq
                If rxq.Count = 0 Then Return -1
                nrx += 1
                Return rxq.Dequeue
            End SyncLock
        End Function

        ' 1 while a character waits: the emulator reads a condition as true when it is 1
        Public Function hasdata() As Integer
            SyncLock rxq
                Return If(rxq.Count > 0, 1, 0)
            End SyncLock
        End Function
    End Class
End Namespace
