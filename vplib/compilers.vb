Imports System.IO

Namespace vplib
    ' The device back-ends. Their Shared text is the device name, the key into the program's
    ' translation tables. Those with a compiler here compile the file fn into image (Debian's nbc
    ' for NXT, the stand-ins of stubs for the others); linkG loads the image to the board.

    Public Class PropellerC
        Inherits vpwidget.compilerC
        Public Shared text As String = "Propeller"
        Public Sub New()
            name = text
            ext = ".spin"
            id = 1
        End Sub

        ''' <summary>
        ''' Compiles the Spin file fn into image with the Spin compiler. A ".binary" file (the image
        ''' that Save As .exe puts beside the program the /run player opens) is the image already.
        ''' </summary>
        Public Overrides Function compile(ByVal b As Boolean) As Boolean
            If fn.EndsWith(".binary") Then
                lresult.init()
                image = IO.File.ReadAllBytes(fn)
                Return True
            End If
            Return standin("SPIN", "'", True)
        End Function
    End Class

    Public Class arduinoC
        Inherits vpwidget.compilerC
        Public Shared text As String = "Arduino"
        ' what setupcompile prepared for the compile step
        Public idirs As String
        Public srcfiles As New List(Of String)
        Public pmbfiles As New List(Of String)
        Public bkpt As Integer

        Public Sub New()
            name = text
            ext = ".cpp"
            id = 8
        End Sub

        ''' <summary>
        ''' makes a new build folder and keeps the include dirs and source files for the compile;
        ''' returns the path of the main source file in that folder.
        ''' </summary>
        Public Function setupcompile(ByVal idirs As String, ByVal src As List(Of String), ByVal pmb As List(Of String)) As String
            Me.idirs = idirs
            srcfiles = New List(Of String)(src)
            pmbfiles = New List(Of String)(pmb)
            Return Path.Combine(vpwidget.globals.extd.makeUTempDir(), src(0))
        End Function

        ' the Arduino core of Debian's arduino-core-avr
        Public Shared coredir As String = "/usr/share/arduino/hardware/arduino/avr"

        ''' <summary>
        ''' Compiles what setupcompile prepared (fn, the source files found first in the search
        ''' folders ldir, the imported files) with the Arduino core for the device's mcu, f_cpu and
        ''' variant, by Debian's avr-gcc, into image: the Intel hex of the program. The first error
        ''' goes to lresult with its file and line.
        ''' </summary>
        Public Overrides Function compile(ByVal b As Boolean) As Boolean
            lresult.init()
            Dim dir As String = Path.GetDirectoryName(fn)
            Dim core As String = Path.Combine(coredir, "cores", "arduino")
            Dim inc As String = idirs & String.Concat(vpwidget.globals.extd.ldir.Select(Function(x) String.Format(" -I""{0}""", x)))
            ' The sketch gets its prototypes as the Arduino build makes them: arduino-builder (with arduino-ctags)
            ' writes fn, copied as the sketch s/s.ino, with them into build/sketch/s.ino.cpp, which is compiled in
            ' fn's place; its lines name s.ino, whose errors run shows in fn.
            Directory.CreateDirectory(Path.Combine(dir, "build"))
            File.Copy(fn, Path.Combine(Directory.CreateDirectory(Path.Combine(dir, "s")).FullName, "s.ino"), True)
            If Not run("arduino-builder", String.Format("-preprocess -hardware /usr/share/arduino-builder -hardware ""{0}"" -tools /usr/bin -fqbn arduino:avr:nano -prefs build.mcu={1} -prefs build.f_cpu={2} -prefs build.variant={3} -prefs ""compiler.cpp.extra_flags={4}"" -build-path build s/s.ino",
                Path.GetDirectoryName(Path.GetDirectoryName(coredir)), vars("mcu"), vars("f_cpu"), vars("variant"), inc.Replace("-I""", """-I").Replace("""", "\""")), dir) Then Return False
            Dim a As New List(Of String) From {"-mmcu=" & vars("mcu"), "-DF_CPU=" & vars("f_cpu"), "-DARDUINO=10807", "-DARDUINO_ARCH_AVR",
                "-DDECIMAL_DIG=__DECIMAL_DIG__", "-Os -w -std=gnu++11 -fpermissive -fno-exceptions -fno-threadsafe-statics",
                "-ffunction-sections -fdata-sections -Wl,--gc-sections", inc}
            a.Add(String.Format("-I""{0}"" -I""{1}""", core, Path.Combine(coredir, "variants", vars("variant"))))
            a.Add(String.Format("""{0}""", Path.Combine(dir, "build", "sketch", "s.ino.cpp")))
            For Each s As String In srcfiles.Skip(1)
                Dim f = vpwidget.globals.extd.ldir.Select(Function(x) Path.Combine(x, s)).FirstOrDefault(Function(x) File.Exists(x))
                a.Add(String.Format("""{0}""", If(f, s)))
            Next
            For Each s As String In pmbfiles
                a.Add(String.Format("""{0}""", s))
            Next
            For Each s As String In Directory.GetFiles(core).Where(Function(x) System.Text.RegularExpressions.Regex.IsMatch(x, "\.(c|cpp|S)$"))
                a.Add(String.Format("""{0}""", s))
            Next
            Dim elf As String = Path.ChangeExtension(fn, ".elf")
            a.Add(String.Format("-o ""{0}"" -lm", elf))
            If Not run("avr-gcc", String.Join(" ", a), dir) Then Return False
            If Not run("avr-objcopy", String.Format("-O ihex -R .eeprom ""{0}"" ""{1}""", elf, Path.ChangeExtension(fn, ".hex")), dir) Then Return False
            image = File.ReadAllBytes(Path.ChangeExtension(fn, ".hex"))
            Return True
        End Function

        ' runs the tool exe; when it fails, its first error (file:line:column: error: message) or
        ' its output goes to lresult
        Private Function run(ByVal exe As String, ByVal args As String, ByVal dir As String) As Boolean
            Dim rc As Integer = tool(exe, args, dir, "Arduino compiler")
            If rc <= 0 Then Return rc = 0
            Dim m = System.Text.RegularExpressions.Regex.Match(lresult.logstr, "^(.+?):(\d+):\d+: (?:fatal )?error: (.*)$", System.Text.RegularExpressions.RegexOptions.Multiline)
            If Not m.Success Then
                lresult.Compile.Error = "Arduino compile failed"
                lresult.Compile.Detail = lresult.logstr
                Return False
            End If
            Dim f As String = Path.GetFullPath(Path.Combine(dir, m.Groups(1).Value))
            If f.EndsWith(".ino") Then f = fn
            seterr(File.ReadAllLines(f), CInt(m.Groups(2).Value), m.Groups(3).Value)
            lresult.Compile.Filename = f
            Return False
        End Function

        ''' <summary>
        ''' the breakpoint for the next run.
        ''' </summary>
        Public Sub setbkpt(ByVal brk As Integer)
            bkpt = brk
        End Sub
    End Class

    Public Class bsC
        Inherits vpwidget.compilerC
        Public Shared text As String = "BS2"
        Public Sub New()
            name = text
            ext = ".bs2"
            id = 2
        End Sub

        ' Compiles the PBASIC file fn into image with the stand-in compiler.
        Public Overrides Function compile(ByVal b As Boolean) As Boolean
            Return standin("BS2", "'", False)
        End Function
    End Class

    Public Class nxtC
        Inherits vpwidget.compilerC
        Public Shared text As String = "NXT"
        Public Sub New()
            name = text
            ext = ".nxc"
            id = 16
        End Sub

        ''' <summary>
        ''' Compiles the NXC file fn into image with the NXC compiler nbc; its first error goes to
        ''' lresult with its line.
        ''' </summary>
        Public Overrides Function compile(ByVal b As Boolean) As Boolean
            lresult.init()
            Dim rxe As String = Path.ChangeExtension(fn, ".rxe")
            Dim rc As Integer = tool("nbc", String.Format("-O=""{0}"" ""{1}""", rxe, fn), Path.GetDirectoryName(fn), "NXC compiler")
            If rc < 0 Then Return False
            If rc = 0 AndAlso File.Exists(rxe) Then
                image = File.ReadAllBytes(rxe)
                Return True
            End If
            Dim m = System.Text.RegularExpressions.Regex.Match(lresult.logstr, "# Error: (.*)\r?\n\s*File ""(.*)"" ; line (\d+)")
            If Not m.Success Then
                lresult.Compile.Error = "NXC compile failed"
                lresult.Compile.Detail = lresult.logstr
                Return False
            End If
            seterr(File.ReadAllLines(fn), CInt(m.Groups(3).Value), m.Groups(1).Value)
            Return False
        End Function
    End Class

    Public Class picaxeC
        Inherits vpwidget.compilerC
        Public Shared text As String = "PICAXE"
        Public Sub New()
            name = text
            ext = ".bas"
            id = 4
        End Sub

        ' Compiles the PICAXE BASIC file fn into image with the stand-in compiler.
        Public Overrides Function compile(ByVal b As Boolean) As Boolean
            Return standin("PICAXE", "'", False)
        End Function
    End Class

    Public Class rpiC
        Inherits vpwidget.compilerC
        Public Shared text As String = "RPi"
        Public Sub New()
            name = text
            id = vpwidget.devcodes.piton
        End Sub
    End Class

    Public Class asebaC
        Inherits vpwidget.compilerC
        Public Shared text As String = "Aseba"
        ' terminal strings and the variable list of the program
        Public strs As New List(Of String)
        Public varl As String = ""
        Public Sub New()
            name = text
            ext = ".aesl"
            id = 256
        End Sub

        ' Compiles the Aseba file fn into image with the stand-in compiler.
        Public Overrides Function compile(ByVal b As Boolean) As Boolean
            Return standin("ASEBA", "#", False)
        End Function
    End Class
End Namespace
