Imports System.Text
Imports System.Text.RegularExpressions

Namespace vpwidget
    ''' <summary>
    ''' A device and its compiler: the current one is globals.d. The base class is a device with no
    ''' compiler and no board behind it; the platform classes override what they support.
    ''' </summary>
    Public Class compilerC
        Public cfg As New U_cfg
        Public com As U_com = New U_com
        Public dat As New U_dat
        Public lresult As New U_lresult
        Public portd As New portd
        Public map As New mapc
        Public custom As customC.nodeC = New customC.nodeC
        Public name As String = ""
        Public nick As String = "Default"
        Public fn As String = ""
        Public hw As String = ""
        Public ftitle As String = ""
        Public rslt As String = ""
        Public ext As String = ""
        Public compileinfo As String = ""
        Public initvar As String = ""
        Public whenshown As String = ""
        Public id As Integer
        Public connected As Boolean
        Public compileO As Boolean
        Public toEEPROM As Boolean
        Public debugg As Boolean
        Public dostop As Boolean
        Public dontShowCompileError As Boolean
        Public haslivevalues As Boolean
        Public hidemenu As Boolean
        Public livevalues As Boolean
        Public mark As Boolean
        Public livedit As String = ""
        Public how As doS
        Public vars As New Dictionary(Of String, String)
        Public controlvaraddr As Integer() = New Integer() {}
        ' the image of the last compile
        Public image As Byte()

        Public Sub New()
            com.myd = Me
        End Sub

        ''' <summary>
        ''' Compiles fn into image (vplib.linkG loads it to the device). The base device has no
        ''' compiler: the result is an error in lresult and False.
        ''' </summary>
        Public Overridable Function compile(ByVal b As Boolean) As Boolean
            lresult.init()
            lresult.Compile.Error = "No compiler for this device"
            lresult.Compile.Detail = If(name = "", "no device is selected", "device " & name & " has no compiler here")
            Return False
        End Function

        ''' <summary>
        ''' Puts compile error msg at line (1-based) of the source src into lresult, with the
        ''' line before and after it.
        ''' </summary>
        Protected Sub seterr(ByVal src As String(), ByVal line As Integer, ByVal msg As String)
            Dim ln = Function(i As Integer) If(i >= 1 And i <= src.Length, src(i - 1), "")
            lresult.Compile.Error = msg
            lresult.Compile.line = line
            lresult.Compile.l1 = ln(line - 1)
            lresult.Compile.l2 = ln(line)
            lresult.Compile.l3 = ln(line + 1)
            lresult.Compile.Filename = fn
            lresult.Compile.Detail = String.Format("{0}({1})", IO.Path.GetFileName(fn), line)
        End Sub

        ''' <summary>
        ''' Runs the compiler exe (what names it for the user) in dir with args; its error output goes
        ''' to lresult.logstr. Returns its exit code, or -1 when it could not be started.
        ''' </summary>
        Protected Function tool(ByVal exe As String, ByVal args As String, ByVal dir As String, ByVal what As String) As Integer
            Dim si As New ProcessStartInfo(exe, args)
            si.UseShellExecute = False
            si.RedirectStandardOutput = True
            si.RedirectStandardError = True
            si.WorkingDirectory = dir
            Dim p As Process
            Try
                p = Process.Start(si)
            Catch ex As Exception
                lresult.Compile.Error = "The " & what & " (" & exe & ") could not be started"
                lresult.Compile.Detail = ex.Message
                Return -1
            End Try
            Dim o = p.StandardOutput.ReadToEndAsync
            lresult.logstr = p.StandardError.ReadToEnd
            p.WaitForExit()
            Return p.ExitCode
        End Function

        ''' <summary>
        ''' Compiles fn into image with the stand-in compiler of platform name (for the platforms
        ''' whose compiler no package serves); comment starts a comment, braces also enclose one.
        ''' </summary>
        Protected Function standin(ByVal name As String, ByVal comment As String, ByVal braces As Boolean) As Boolean
            lresult.init()
            Dim src As String() = IO.File.ReadAllLines(fn)
            Dim l As Integer, m As String = ""
            If spin.PlainCompiler.compile(name, src, comment, braces, image, l, m) Then Return True
            seterr(src, l, m)
            Return False
        End Function

        ''' <summary>
        ''' Draws the device's picture; the base device has none and draws its name.
        ''' </summary>
        Public Overridable Sub draw(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            g.DrawString(nick, SystemFonts.DefaultFont, Brushes.Black, x, y)
        End Sub

        ''' <summary>
        ''' The runner that emulates this device: it drives and senses through the device's board.
        ''' </summary>
        Public Overridable Function getrunner() As runC
            Return New boardrunC(Me)
        End Function

        ''' <summary>
        ''' Writes the compiled image to the file rslt; nothing while there is no image.
        ''' </summary>
        Public Overridable Sub img2file()
            If image IsNot Nothing Then IO.File.WriteAllBytes(rslt, image)
        End Sub

        Public Overridable Function info() As String
            Return String.Format("Device: {0} ({1})", name, nick)
        End Function

        Public Overridable Function tostr() As String
            Return String.Format("{0}:{1}{2}", nick, name, If(connected, " connected", ""))
        End Function

        Public Overridable Sub dispose2()
            Try
                com.Close()
            Catch
            End Try
            connected = False
        End Sub

        ''' <summary>
        ''' Details of a compile error.
        ''' </summary>
        Public Class CompileErr
            Public [Error] As String = ""
            Public Detail As String = ""
            Public l1 As String = ""
            Public l2 As String = ""
            Public l3 As String = ""
            Public msg As String = ""
            Public Filename As String = ""
            Public line As Integer
        End Class

        ''' <summary>
        ''' A variable of this device linked to variable thv of another device; upd counts updates.
        ''' </summary>
        Public Class mapv
            Public myv As String = ""
            Public thv As String = ""
            Public upd As Integer
        End Class

        ''' <summary>
        ''' The swarm map of a device: its variables and, per other device, the linked variables.
        ''' </summary>
        Public Class mapc
            Private _mapstr As String = ""
            ''' <summary>
            ''' The map as text: "myvar=device.var" items separated by commas, e.g.
            ''' "x=bot2.y,s=bot3.speed". Setting it fills varl and devToVar.
            ''' </summary>
            Public Property mapstr As String
                Get
                    Return _mapstr
                End Get
                Set(value As String)
                    _mapstr = If(value, "")
                    varl.Clear()
                    devToVar.Clear()
                    For Each it As String In _mapstr.Split(","c)
                        Dim m = System.Text.RegularExpressions.Regex.Match(it.Trim, "^(\w+)=(\w+)\.(\w+)$")
                        If Not m.Success Then Continue For
                        Dim mv As New mapv With {.myv = m.Groups(1).Value, .thv = m.Groups(3).Value}
                        If Not varl.Contains(mv.myv) Then varl.Add(mv.myv)
                        If Not devToVar.ContainsKey(m.Groups(2).Value) Then devToVar(m.Groups(2).Value) = New List(Of mapv)
                        devToVar(m.Groups(2).Value).Add(mv)
                    Next
                End Set
            End Property
            Public param As Object
            Public varl As New List(Of String)
            Public devToVar As New Dictionary(Of String, List(Of mapv))

            ''' <summary>
            ''' Clears the update marks of the maps of every device.
            ''' </summary>
            Public Shared Sub domaps()
                For Each dv As compilerC In extd.devices.Values
                    For Each l In dv.map.devToVar.Values
                        For Each v As mapv In l
                            v.upd = 0
                        Next
                    Next
                Next
            End Sub
        End Class

        Public Enum doS
            file
            img
            c
            sendl
            vasmonly
        End Enum
    End Class

    ''' <summary>
    ''' The serial port of a device. The config string is "name" or "name,bluetooth" with the
    ''' flag "xbee" after the name.
    ''' </summary>
    Public Class portd
        Public name As String = ""
        Public port As String = ""
        Public bluetooth As String = ""
        Public isxbee As Boolean

        Public Function cfg() As String
            Dim l As New List(Of String) From {port}
            If isxbee Then l.Add("xbee")
            If bluetooth > "" Then l.Add("bt=" & bluetooth)
            Return String.Join(",", l)
        End Function

        ''' <summary>
        ''' The port of a saved config string (see cfg). "-2_Auto" is the automatic port.
        ''' </summary>
        Public Shared Function findcfg(ByVal s As String) As portd
            Dim p As New portd
            If s Is Nothing Then s = ""
            Dim a As String() = s.Split(","c)
            p.port = a(0)
            For i As Integer = 1 To a.Length - 1
                If a(i) = "xbee" Then p.isxbee = True
                If a(i).StartsWith("bt=") Then p.bluetooth = a(i).Substring(3)
            Next
            Dim m As Match = Regex.Match(p.port, "^-?\d+_(.*)$")
            p.name = If(m.Success, m.Groups(1).Value, p.port)
            Return p
        End Function
    End Class

    ''' <summary>
    ''' A live-data channel (a variable of the running program).
    ''' </summary>
    Public Class extch
        Public name As String = ""
        Public strval As String = ""
        Public defaultValue As Integer
        Public bits As New U_bits

        Public Sub New()
        End Sub

        Public Sub New(ByVal name As String)
            Me.name = name
            strval = "0"
        End Sub

        Public Function getint() As Integer
            Return vali(strval)
        End Function

        Public Function getdbl() As Double
            Return pval(strval)
        End Function

        Public Function tostr(ByVal v As Double) As String
            Return v.ToString(Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class U_bits
        Public bitStr As String = ""
    End Class

    ''' <summary>
    ''' The live variable table of a device.
    ''' </summary>
    Public Class U_dat
        Public ch As New List(Of extch)
        Public tmpV As String() = New String() {}

        ''' <summary>
        ''' The channel called name; Nothing if there is none, unless create makes it.
        ''' </summary>
        Public Function lookup(ByVal name As String, ByVal create As Boolean) As extch
            SyncLock ch
                For Each c As extch In ch
                    If c.name = name Then Return c
                Next
                If Not create Then Return Nothing
                Dim n As New extch(name)
                ch.Add(n)
                Return n
            End SyncLock
        End Function

        ''' <summary>
        ''' Sends value v to variable name of the device.
        ''' </summary>
        Public Sub send(ByVal name As String, ByVal v As Integer)
            Dim c As extch = lookup(name, False)
            If c IsNot Nothing Then c.strval = v.ToString
        End Sub

        Public Sub clear()
            SyncLock ch
                ch.Clear()
            End SyncLock
        End Sub
    End Class

    ''' <summary>
    ''' Result of the last compile/load.
    ''' </summary>
    Public Class U_lresult
        Public auto As Boolean
        Public overview As String = ""
        Public logstr As String = ""
        Public build As String = ""
        Public Compile As New compilerC.CompileErr
        Public Exception As Exception

        Public Sub init()
            overview = ""
            logstr = ""
            build = ""
            Compile = New compilerC.CompileErr
            Exception = Nothing
        End Sub
    End Class
End Namespace
