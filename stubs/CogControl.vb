' Stand-in for the outside robot-simulator link (namespaces CogControlProgramNamespace and CogCSharpRuntime),
' written from the program's callers (cogprogC.vb, cogMc.vb). The simulator host it talked to is not here, so this
' is a plain host: Exec runs GetDevices, then ControlLoop while ExitCondition is true, then CleanUp, without any
' network. Motor commands set the motor state held here (power, turned degrees), sensor set-up records the sensor
' kind per port, and a sensor reads the value held for its port (0: no simulator feeds it). The communicator
' knows no devices.
Imports System.Threading

Namespace CogCSharpRuntime

    Public Class Control
        Private value As Single
        Public Sub queryValue(ByRef v As Single, timeout As ULong)
            v = value
        End Sub
    End Class

    Public Class Device
        Private controls As New Dictionary(Of String, Control)
        Public Function getControlNames() As String()
            Return controls.Keys.ToArray
        End Function
        Public Function getControlByName(n As String) As Control
            Return controls(n)
        End Function
    End Class

End Namespace

Namespace CogControlProgramNamespace

    ' the link to the simulator: its devices by name
    Public Class Communicator
        Private devices As New Dictionary(Of String, CogCSharpRuntime.Device)
        Public Function GetDeviceNames() As String()
            Return devices.Keys.ToArray
        End Function
        Public Function getDeviceByName(n As String) As CogCSharpRuntime.Device
            Return devices(n)
        End Function
        Public Sub disconnect()
            devices.Clear()
        End Sub
    End Class

    Public Class NXTControlProgram
        Protected _localIPAddress As String
        Protected _localPort As Integer
        Protected _remoteIPAddress As String
        Protected _remotePort As Integer
        Protected _simProjectPath As String
        Protected _comm As New Communicator

        ' motors A, B, C: power and degrees turned; sensor ports 1-4 (0-3): kind and value
        Private power(2) As Integer
        Private turned(2) As Integer
        Private skind(3) As String
        Private sval(3) As Integer

        Public Sub New()
        End Sub

        Public Overridable Sub GetDevices()
        End Sub

        Public Overridable Sub ControlLoop()
        End Sub

        Public Overridable Function ExitCondition() As Boolean
            Return False
        End Function

        Public Overridable Sub CleanUp()
        End Sub

        ' runs the control program until ExitCondition turns false
        Public Sub Exec()
            GetDevices()
            While ExitCondition()
                ControlLoop()
                Thread.Sleep(10)
            End While
            CleanUp()
        End Sub

        Public Sub Dispose()
            _comm.disconnect()
        End Sub

        ' output port numbers: 0-2 one motor, 3 A+B, 4 A+C, 5 B+C, 6 all three
        Private Function motors(port As Byte) As Integer()
            Select Case port
                Case 0, 1, 2 : Return {port}
                Case 3 : Return {0, 1}
                Case 4 : Return {0, 2}
                Case 5 : Return {1, 2}
                Case 6 : Return {0, 1, 2}
            End Select
            Throw New ArgumentException("no such output port: " & port)
        End Function

        Public Sub OnFwd(port As Byte, pwr As Integer)
            For Each m In motors(port)
                power(m) = pwr
            Next
        End Sub

        Public Sub RotateMotor(port As Byte, pwr As Integer, angle As Integer)
            For Each m In motors(port)
                turned(m) += angle
                power(m) = 0
            Next
        End Sub

        ' synchronised motors: turnpct shares the angle between the two (100 or -100: they turn opposite ways)
        Public Sub RotateMotorEx(ports As Byte, pwr As Integer, angle As Integer, turnpct As Integer, sync As Boolean, stopp As Boolean)
            Dim ms = motors(ports)
            For i = 0 To ms.Length - 1
                Dim a = angle
                If sync AndAlso ms.Length = 2 Then
                    If turnpct > 0 And i = 1 Then a = angle * (50 - turnpct) \ 50
                    If turnpct < 0 And i = 0 Then a = angle * (50 + turnpct) \ 50
                End If
                turned(ms(i)) += a
                power(ms(i)) = 0
            Next
        End Sub

        Public Sub SetSensorTouch(p As Byte)
            skind(p) = "touch"
        End Sub
        Public Sub SetSensorLowSpeed(p As Byte)
            skind(p) = "lowspeed"
        End Sub
        Public Sub SetSensorLight(p As Byte)
            skind(p) = "light"
        End Sub
        Public Sub SetSensorColorFull(p As Byte)
            skind(p) = "colorfull"
        End Sub
        Public Sub SetSensorColorRed(p As Byte)
            skind(p) = "colorred"
        End Sub
        Public Sub SetSensorColorGreen(p As Byte)
            skind(p) = "colorgreen"
        End Sub
        Public Sub SetSensorColorBlue(p As Byte)
            skind(p) = "colorblue"
        End Sub
        Public Sub SetSensorColorNone(p As Byte)
            skind(p) = "colornone"
        End Sub

        Public Function SensorUS(p As Byte) As Integer
            Return sval(p)
        End Function

        Public Function Sensor(p As Byte) As Integer
            Return sval(p)
        End Function
    End Class

End Namespace
