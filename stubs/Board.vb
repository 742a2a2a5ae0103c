' Stand-in for a microcontroller board on a serial port. Boards are devices and are not rebuilt here, so this
' plain board answers the traffic the program sends to one, written from the program's callers (the port choice,
' the upload of a compiled image, live values, the terminal and the runner's motor, servo, tone, packet and sensor
' commands). It is offered as the port "Board" (portname). It runs no uploaded code: it keeps the image, says
' where it was loaded, writes a line to its terminal when a program starts, echoes what is typed into the
' terminal, keeps the values written to its variables and the state of its motors and servos, and a sensor reads
' the value held for its port (set with setsensor).
Imports System.Text

Namespace board
    Public Class StandInBoard
        Public Const portname As String = "Board"
        ''' <summary>The one stand-in board.</summary>
        Public Shared ReadOnly the As New StandInBoard

        Public ram As Byte()
        Public eeprom As Byte()
        Public running As Boolean
        Public loads As Integer
        Public resets As Integer
        Public ml, mr, tone As Integer
        Public servos As New Dictionary(Of Integer, Integer)
        Public ints As Integer()
        Private vars As New Dictionary(Of Integer, Integer)
        Private sensors As New Dictionary(Of Integer, Integer)
        Private term As New StringBuilder

        ''' <summary>
        ''' Takes image img into RAM, or into EEPROM when toEEPROM, starts it and tells the result.
        ''' An empty image is refused.
        ''' </summary>
        Public Function upload(ByVal img As Byte(), ByVal toEEPROM As Boolean) As String
            SyncLock Me
                If img Is Nothing OrElse img.Length = 0 Then Return "Error: empty image"
                ram = img
                If toEEPROM Then eeprom = img
                loads += 1
                start()
                Return String.Format("{0} bytes loaded into {1}", img.Length, If(toEEPROM, "EEPROM", "RAM"))
            End SyncLock
        End Function

        ''' <summary>
        ''' Restarts the board: RAM is lost, the EEPROM program (if any) starts again.
        ''' </summary>
        Public Sub reset()
            SyncLock Me
                resets += 1
                ram = eeprom
                running = False
                ml = 0 : mr = 0 : tone = 0
                vars.Clear()
                If ram IsNot Nothing Then start()
            End SyncLock
        End Sub

        Private Sub start()
            running = True
            ml = 0 : mr = 0
            vars.Clear()
            term.Append("program started (" & ram.Length & " bytes)" & vbCr)
        End Sub

        ''' <summary>
        ''' What the board wrote to its terminal since the last read.
        ''' </summary>
        Public Function readterminal() As String
            SyncLock Me
                Dim s As String = term.ToString
                term.Clear()
                Return s
            End SyncLock
        End Function

        ''' <summary>
        ''' A character sent to the board's terminal; the board echoes it.
        ''' </summary>
        Public Sub writeterminal(ByVal c As Integer)
            SyncLock Me
                term.Append(ChrW(c))
            End SyncLock
        End Sub

        Public Sub setvar(ByVal i As Integer, ByVal v As Integer)
            SyncLock Me
                vars(i) = v
            End SyncLock
        End Sub

        Public Function getvar(ByVal i As Integer) As Integer
            SyncLock Me
                Dim v As Integer
                vars.TryGetValue(i, v)
                Return v
            End SyncLock
        End Function

        Public Sub setmotor(ByVal l As Integer, ByVal r As Integer)
            SyncLock Me
                ml = l : mr = r
            End SyncLock
        End Sub

        Public Sub setservo(ByVal n As Integer, ByVal v As Integer)
            SyncLock Me
                servos(n) = v
            End SyncLock
        End Sub

        Public Sub sound(ByVal freq As Integer, ByVal ms As Integer)
            tone = freq
        End Sub

        ''' <summary>Keeps the last packet of numbers sent to the board.</summary>
        Public Sub setints(ByVal v As Integer())
            SyncLock Me
                ints = CType(v.Clone, Integer())
            End SyncLock
        End Sub

        Public Sub setsensor(ByVal port As Integer, ByVal v As Integer)
            SyncLock Me
                sensors(port) = v
            End SyncLock
        End Sub

        Public Function sensor(ByVal port As Integer) As Integer
            SyncLock Me
                Dim v As Integer
                sensors.TryGetValue(port, v)
                Return v
            End SyncLock
        End Function
    End Class
End Namespace
