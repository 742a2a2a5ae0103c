' Replacement for the outside Raspberry Pi GPIO library (namespaces PiSharp.LibGpio and PiSharp.LibGpio.Entities),
' written from the program's callers. It uses the Linux sysfs GPIO files: a pin is exported by writing its number
' to <root>/export, then <root>/gpio<n>/direction gets "in" or "out" and <root>/gpio<n>/value gets "1" or "0".
' <root> is the environment variable GPIO_ROOT, default /sys/class/gpio (a plain folder works for tests).
Imports System.IO

Namespace PiSharp.LibGpio.Entities

    ' Broadcom (BCM) pin numbers; the program casts its pin number straight to this type
    Public Enum BroadcomPinNumber
        Gpio0 = 0
        Gpio1
        Gpio2
        Gpio3
        Gpio4
        Gpio5
        Gpio6
        Gpio7
        Gpio8
        Gpio9
        Gpio10
        Gpio11
        Gpio12
        Gpio13
        Gpio14
        Gpio15
        Gpio16
        Gpio17
        Gpio18
        Gpio19
        Gpio20
        Gpio21
        Gpio22
        Gpio23
        Gpio24
        Gpio25
        Gpio26
        Gpio27
    End Enum

    Public Enum Direction
        Input
        Output
    End Enum

End Namespace

Namespace PiSharp.LibGpio

    Public Class LibGpio
        Public Shared Property Gpio As New LibGpio

        Private ReadOnly Property root As String
            Get
                Dim r = Environment.GetEnvironmentVariable("GPIO_ROOT")
                If String.IsNullOrEmpty(r) Then r = "/sys/class/gpio"
                Return r
            End Get
        End Property

        Private Function pindir(pin As Entities.BroadcomPinNumber) As String
            Return Path.Combine(root, "gpio" & CInt(pin))
        End Function

        ' exports the pin if it is not yet there, then sets its direction
        Public Sub SetupChannel(pin As Entities.BroadcomPinNumber, dir As Entities.Direction)
            Dim pd = pindir(pin)
            If Not Directory.Exists(pd) Then
                File.WriteAllText(Path.Combine(root, "export"), CInt(pin).ToString)
                ' sysfs makes the folder itself; in a plain folder it is made here
                If Not Directory.Exists(pd) Then Directory.CreateDirectory(pd)
            End If
            File.WriteAllText(Path.Combine(pd, "direction"), If(dir = Entities.Direction.Output, "out", "in"))
        End Sub

        Public Sub OutputValue(pin As Entities.BroadcomPinNumber, value As Boolean)
            File.WriteAllText(Path.Combine(pindir(pin), "value"), If(value, "1", "0"))
        End Sub
    End Class

End Namespace
