''' <summary>
''' Connects cogMc to a control-program base class. The constructor stores the network endpoints.
''' getval sets a sensor port up by type code and reads it, while getsensors rebuilds mc.sensors
''' from the connected devices. move, turn, setm and setmotor2 pass drive commands on to the base's
''' motor calls. The base loop runs while mc.run is true, and CleanUp disconnects.
''' </summary>
Public Class cogprogC
    Inherits CogControlProgramNamespace.NXTControlProgram
    Dim mc As cogMc

    Sub New(ByVal localIPAddr As String, ByVal localPort As Integer, ByVal remoteIPAddr As String, ByVal remotePort As Integer, ctrl As cogMc)
        MyBase.New()
        MyBase._localIPAddress = localIPAddr
        MyBase._localPort = localPort
        MyBase._remoteIPAddress = remoteIPAddr
        MyBase._remotePort = remotePort

        Me._simProjectPath = "C:\Users\devuser\Desktop\cogmation\NXTBase\NXTBase.rsproj"
        mc = ctrl
    End Sub

    Function getval(_pp As Integer, _t As Integer, vl As Integer) As Integer
        Dim _p As Byte = _pp
        ' _t chooses how the port is set up before the read: 0 is touch, 1 is ultrasonic (read
        ' through SensorUS), 2 is full colour, 8 is light, and 3 is one colour mode picked by vl
        ' (5 red, 3 green, 2 blue, else none). Any other code returns -1 without touching the
        ' port.
        Select Case _t
            Case 0
                SetSensorTouch(_p)
            Case 1
                SetSensorLowSpeed(_p)
                Return SensorUS(_p)
            Case 3 'color
                Select Case vl
                    Case 5 : SetSensorColorRed(_p)
                    Case 3 : SetSensorColorGreen(_p)
                    Case 2 : SetSensorColorBlue(_p)
                    Case Else : SetSensorColorNone(_p)
                End Select
            Case 8 : SetSensorLight(_p)
            Case 2 : SetSensorColorFull(_p)
            Case Else : Return -1
        End Select
        Return Sensor(_p)
    End Function

    Sub getsensors()
        Dim d As CogCSharpRuntime.Device
        Dim dne As String() = _comm.GetDeviceNames
        mc.sensors.Clear()
        For Each d_name In dne
            d = _comm.getDeviceByName(d_name)
            For Each c_name In d.getControlNames
                ' The pause comes before the filters, so every control costs 100 ms, skipped ones
                ' too.
                Threading.Thread.Sleep(100)
                If c_name.ToLower = "config" Then Continue For
                ' Controls of the four motor device names are left out, and the rest are listed as
                ' "device.control".
                Select Case d_name.ToLower
                    Case "leftmotor", "lmotor", "rightmotor", "rmotor" : Continue For
                End Select
                mc.sensors.Add(New vpwidget.sensorc(d_name & "." & c_name, d.getControlByName(c_name)))
            Next
        Next

    End Sub

    Public Overrides Sub GetDevices()
        ' Lists nothing itself: it empties the list and sets cogstarted, leaving the listing to
        ' getsensors.
        mc.sensors.Clear()
        mc.cogstarted = True
    End Sub

   
    Sub move(_cruisespeed As Integer, _mm As Integer, _movec As Integer, _turn As Integer, _brake As Boolean)
        ' A negative distance becomes a positive one with the heading turned round, so -100 at 0
        ' becomes 100 at 180.
        If _mm < 0 Then
            _turn += 180
            _mm = -_mm
        End If

        ' Brings _turn into 0..359 for any value from -720 upward, e.g. -30 becomes 330.
        _turn = (_turn + 720) Mod 360

        ' Integer division, so _mm 25 with _movec 7 gives 17 degrees; the speed is also cut to a
        ' tenth.
        Dim _deg = (_mm * _movec) \ 10
        _cruisespeed \= 10

        ' Headings past 90 drive backward, so the turn argument always stays within -90..90. For
        ' example, 300 drives forward with -60, 200 backward with 20, and 120 backward with -60.
        If _turn >= 270 Then
            RotateMotorEx(5, _cruisespeed, _deg, _turn - 360, True, _brake)
        ElseIf _turn >= 180 Then
            RotateMotorEx(5, _cruisespeed, -_deg, _turn - 180, True, _brake)
        ElseIf _turn > 90 Then
            RotateMotorEx(5, _cruisespeed, -_deg, _turn - 180, True, _brake)
        Else
            RotateMotorEx(5, _cruisespeed, _deg, _turn, True, _brake)
        End If

    End Sub

    Sub setmotor2(a As Integer, b As Integer, c As Integer)
        RotateMotor(a, b, c)
    End Sub

    Sub setm(lm As Integer, rm As Integer)
        Try
            ' Speeds are cut to a tenth. An exception from either call is discarded, and one from
            ' the left call skips the right.
            OnFwd(2, lm \ 10)
            OnFwd(1, rm \ 10)
        Catch ex As Exception
        End Try
    End Sub

    Sub turn(_cruisespeed As Integer, _deg As Integer, _turnc As Integer, _dir As Integer, _brake As Boolean)
        ' A negative angle is made positive with the direction flipped, so the ±100 turn spins the
        ' other way. Unlike move, the speed is passed on unscaled.
        If _deg < 0 Then
            _dir = -_dir
            _deg = -_deg
        End If
        RotateMotorEx(5, _cruisespeed, (_deg * _turnc) \ 10, If(_dir > 0, 100, -100), True, _brake)
    End Sub

    Public Overrides Sub ControlLoop()
    End Sub

    Public Overrides Function ExitCondition() As Boolean
        'NXT Control Program execution loop... runs until false
        Return mc.run
    End Function

    Public Overrides Sub CleanUp()
        'close all devices
        _comm.disconnect()
    End Sub
End Class
