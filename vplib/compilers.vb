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
        End Sub

        ''' <summary>
        ''' Compiles the NXC file fn into image with the NXC compiler nbc; its first error goes to
        ''' lresult with its line.
        ''' </summary>
        Public Overrides Function compile(ByVal b As Boolean) As Boolean
            lresult.init()
            Dim rxe As String = Path.ChangeExtension(fn, ".rxe")
            Dim si As New ProcessStartInfo("nbc", String.Format("-O=""{0}"" ""{1}""", rxe, fn))
            si.UseShellExecute = False
            si.RedirectStandardOutput = True
            si.RedirectStandardError = True
            si.WorkingDirectory = Path.GetDirectoryName(fn)
            Dim p As Process
            Try
                p = Process.Start(si)
            Catch ex As Exception
                lresult.Compile.Error = "The NXC compiler (nbc) could not be started"
                lresult.Compile.Detail = ex.Message
                Return False
            End Try
            Dim o = p.StandardOutput.ReadToEndAsync
            lresult.logstr = p.StandardError.ReadToEnd
            p.WaitForExit()
            If p.ExitCode = 0 AndAlso File.Exists(rxe) Then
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
