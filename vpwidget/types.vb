Namespace vpwidget
    ''' <summary>
    ''' A dialog shown inside the main window (mform.showdialog2). It raises hclose once closed.
    ''' </summary>
    Public Interface hform
        Inherits IDisposable
        Event hclose()
        Sub close()
        Sub load()
        Sub focus()
    End Interface

    ''' <summary>
    ''' The main window, as the libraries see it.
    ''' </summary>
    Public Interface mform
        Sub showtxt()
        Sub showblks()
        Sub showdialog2(ByVal cc As hform)
        Sub poke(ByVal item As String, ByVal valu As String)
        Function request(ByVal item As String) As String
        Function dothis(ByVal x As Integer) As Integer
        Function setv(ByVal varp As Integer, ByVal v As Double) As Boolean
        Sub settitle(ByVal t As String)
    End Interface

    ''' <summary>
    ''' Marker for things that draw themselves.
    ''' </summary>
    Public Interface candraw
    End Interface

    ''' <summary>
    ''' Run mode of a hardware profile. device, RS, advanced and sim are the saved values 0 to 3;
    ''' the other names are aliases of these: run on the device (compile and load), RobotSim,
    ''' emulate here while driving and sensing through the device, and the built-in simulator.
    ''' </summary>
    Public Enum runE
        device = 0
        RS = 1
        advanced = 2
        sim = 3
        defaultS = device
        direct = device
        prop = device
        bluet = RS
        simulate = RS
        realemu = advanced
        control = advanced
        cntlboard = advanced
        serial = sim
        emulate = sim
        piton
        browserOnly
    End Enum

    Public Enum devcodes
        ' the id of the Arduino device (vplib.arduinoC); 1 is the Propeller's
        arduino = 8
        ' the id of the Raspberry Pi device (vplib.rpiC), whose pins the emulator sets
        piton = 32
    End Enum

    ''' <summary>
    ''' State of the last dialog/background job: pending while one is open, ok once closed.
    ''' </summary>
    Public Enum stresults
        pending = 0
        ok = 1
    End Enum

    Public Delegate Function endpauseD() As Boolean
    Public Delegate Sub msgboxDoneD(ByVal v As DialogResult)
End Namespace
