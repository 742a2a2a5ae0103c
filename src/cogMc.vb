''' <summary>
''' Drives a robot over a cogprogC link built from the two host:port addresses in simaddr. connect
''' runs startcog on a separate thread, which creates the link, runs Exec and then disposes it.
''' Meanwhile connect waits for a start flag, an error or the thread's end. Motion and motor calls
''' forward to comm with the movec and turnc factors read from curhw.custom.
''' </summary>
Public Class cogMc
    Inherits runC

    Public assignt As String
    Public run As Boolean = True
    Public updsense As Boolean
    ''' <summary>
    ''' Written by startcog's thread and read by connect once that thread has ended; Nothing means
    ''' it ended without an error.
    ''' </summary>
    Private conexc As String
    Public cogstarted As Boolean
    Public comm As cogprogC


    Public Overrides Sub connect(ByVal c As String, ByVal cvar As Dictionary(Of String, String))
        ProgressD.upd("Creating Communicator object", 20)
        Dim thCogProg As New Threading.Thread(AddressOf startcog)
        ' Both flags are reset before Start so the wait loop cannot see a previous attempt's
        ' result.
        conexc = Nothing
        cogstarted = False
        thCogProg.Start()
        With curhw.custom
            movec = vali(.getd("_movec", True))
            turnc = vali(.getd("_turnc", True))
        End With

        ' 101 polls of 30 ms give about 3 seconds before the timeout exception.
        For n = 0 To 100
            Threading.Thread.Sleep(30)
            If thCogProg.IsAlive = False Then
                If conexc Is Nothing Then Exit Sub
                Throw New Exception(conexc)
            End If
            If cogstarted Then Exit Sub
        Next

        Throw New Exception("Cogmation hasn't started and has not returned an error")
    End Sub


    Public Overrides Sub init()
        Me.setmotor(0, 0)
    End Sub

    Public Overrides Function moveturn(ByVal mm As Integer, ByVal turn As Integer) As Boolean
        comm.move(motorcruise, mm, movec, turn, brake)
        Return True
    End Function

    Public Overrides Function turn(ByVal deg As Integer) As Boolean
        comm.turn(motorcruise, deg, turnc, 1, brake)
        Return True
    End Function

    Public Overrides Sub setmotor(ByVal ml As Integer, ByVal mr As Integer)
        comm.setm(ml, mr)
    End Sub

    Public Overrides Sub setmotor2(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer)
        ' Failures are passed on to the caller, including CByte throwing when a is outside 0–255.
        comm.RotateMotor(CByte(a), b, c)
    End Sub

    Public Overrides Function getval(ByVal pt As Integer, ByVal tp As Integer, ByVal op As Integer) As Integer
        Try
            Return comm.getval(pt, tp, op)
        Catch ex As Exception
            ' Ports are shown one-based, so pt 0 reads S1; the function then returns the default
            ' 0.
            setProblem(Nothing, "Problem getting value from port: S" & pt + 1)
        End Try
    End Function
    Public Overrides Sub sound(ByVal freq As Integer, ByVal dur As Integer)
        Console.Beep(freq, dur)
    End Sub

    Public Sub startcog()
        ' Tracks the stage reached, so the error text tells whether creating, executing or
        ' disposing failed.
        Dim what = "create"
        Try
            ' For example h1:1000,h2:2000 gives hosts h1 and h2 with ports 1000 and 2000 for the
            ' cogprogC constructor.
            Dim m = System.Text.RegularExpressions.Regex.Match(simaddr, "(.+):(.+),(.+):(.+)")
            If m.Success Then
                comm = New cogprogC(m.Groups(1).Value, vali(m.Groups(2).Value), m.Groups(3).Value, vali(m.Groups(4).Value), Me)
                what = "execute"
                Try
                    comm.Exec()
                    what = "dispose"
                Finally
                    ' Dispose runs after Exec returns or throws.
                    comm.Dispose()
                End Try
            Else
                Throw New Exception("RobotSim address not in the right format.  It resemble: 127.0.0.1:13000,127.0.0.1:13001")
            End If
        Catch ex As Exception
            conexc = "Failed to " & what & " cogmation connection because: " & ex.Message
        End Try
    End Sub

    Public Function getdev() As String
        Dim l As New List(Of String)
        For Each s In sensors
            l.Add(s.label)
        Next
        Return joinc(l, vbCrLf)
    End Function


    Public Overrides Sub close()
        run = False
    End Sub

    Public Overrides Sub updatesensors()
        ' Sensors are requested from comm only while the list is empty.
        If sensors.Count = 0 Then
            comm.getsensors()
        End If
        Dim val As Single
        For Each s In sensors
            CType(s.obj, CogCSharpRuntime.Control).queryValue(val, 50UL)
            ' Readings are scaled by 100 and rounded, so 0.4567 is stored as 46.
            s.val = CInt(val * 100).ToString
        Next
    End Sub


    Public Overrides Function getmsturn(ByVal deg As Integer, ByVal sp As Integer) As Integer
        Dim c, r As Double
        Dim ms As Integer
        c = (sp * 2) / 6000
        r = deg / 180 * Math.PI
        Return ms
    End Function

End Class
