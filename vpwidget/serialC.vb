Namespace vpwidget
    ''' <summary>
    ''' The serial link to the board on a port. Opening it resets the board, as the port's DTR line
    ''' does. Here only the stand-in board answers on a port (board.StandInBoard.portname).
    ''' </summary>
    Public Class serialC
        Inherits U_com
        Public port As String = ""
        Public board As board.StandInBoard

        ''' <summary>
        ''' The link to the board on port p; Nothing when no board answers there. The automatic
        ''' port ("-2_Auto", the /run player's) finds the port the board answers on.
        ''' </summary>
        Public Shared Function open(ByVal p As String) As serialC
            If p <> Global.board.StandInBoard.portname And Not p.EndsWith("_Auto") Then Return Nothing
            Dim c As New serialC
            c.port = p
            c.board = Global.board.StandInBoard.the
            c.board.reset()
            Return c
        End Function

        ''' <summary>
        ''' Sends image img to the board (into EEPROM when eeprom); the board's answer.
        ''' </summary>
        Public Function upload(ByVal img As Byte(), ByVal eeprom As Boolean) As String
            ntx += img.Length
            Return board.upload(img, eeprom)
        End Function

        Friend Overrides Sub rxchar(ByVal c As Integer)
            ntx += 1
            board.writeterminal(c)
        End Sub

        Friend Overrides Function terminaltext(ByVal idx As Integer) As String
            Dim s As String = board.readterminal()
            nrx += s.Length
            SyncLock txbuf
                txbuf.Append(s)
            End SyncLock
            Return MyBase.terminaltext(idx)
        End Function
    End Class

    ''' <summary>
    ''' The runner of a device on its board (Control and Hybrid modes): the program's moves, servos,
    ''' tones and sensor reads go to the board through the device's serial link.
    ''' </summary>
    Public Class boardrunC
        Inherits runC
        Private myd As compilerC
        Private lnk As serialC

        Public Sub New(ByVal d As compilerC)
            myd = d
            type = 1
        End Sub

        Private Function link() As serialC
            Return lnk
        End Function

        ''' <summary>
        ''' Takes the device's serial link, or opens one on its port (in Hybrid mode the device's
        ''' link is the emulator's terminal).
        ''' </summary>
        Public Overrides Sub connect(ByVal c As String, ByVal cvar As Dictionary(Of String, String))
            lnk = TryCast(myd.com, serialC)
            If lnk Is Nothing Then lnk = serialC.open(myd.portd.port)
            If lnk Is Nothing Then setProblem(Nothing, "No device found on port " & myd.portd.name)
            turnc = vali(myd.custom.getd("_turnc", True))
        End Sub

        Public Overrides Sub close()
            lnk = Nothing
        End Sub

        Public Overrides Function isconnected() As Boolean
            Return link() IsNot Nothing
        End Function

        Public Overrides Sub setmotor(ByVal ml As Integer, ByVal mr As Integer)
            MyBase.setmotor(ml, mr)
            If link() IsNot Nothing Then link.board.setmotor(ml, mr)
        End Sub

        Public Overrides Sub servo(ByVal n As Integer, ByVal v As Integer)
            MyBase.servo(n, v)
            If link() IsNot Nothing Then link.board.setservo(n, v)
        End Sub

        Public Overrides Sub sound(ByVal freq As Integer, ByVal dur As Integer)
            If link() IsNot Nothing Then link.board.sound(freq, dur)
        End Sub

        ''' <summary>
        ''' Sends the packet v (arm servo positions, g-code moves) to the board.
        ''' </summary>
        Public Overrides Sub sendInts(ByVal v As Integer())
            If link() IsNot Nothing Then link.board.setints(v)
        End Sub

        ''' <summary>
        ''' Milliseconds a turn of deg takes at speed sp: 50 ms a step of (sp * 2) / 6000 radians, as
        ''' the simulator turns, times the device's turn constant _turnc in tenths.
        ''' </summary>
        Public Overrides Function getmsturn(ByVal deg As Integer, ByVal sp As Integer) As Integer
            Return CInt(Math.Abs(deg / 180 * Math.PI / ((sp * 2) / 6000))) * 50 * turnc \ 10
        End Function

        Public Overrides Function getval(ByVal pt As Integer, ByVal tp As Integer, ByVal op As Integer) As Integer
            If link() Is Nothing Then Return 0
            Return link.board.sensor(pt)
        End Function

        ''' <summary>
        ''' Reads the board's four sensor ports into sensors.
        ''' </summary>
        Public Overrides Sub updatesensors()
            If link() Is Nothing Then Return
            sensors.Clear()
            For i As Integer = 0 To 3
                Dim s As New sensorc("sensor " & i, i)
                s.val = link.board.sensor(i).ToString
                sensors.Add(s)
            Next
        End Sub
    End Class
End Namespace
