Imports System.IO

Namespace vplib
    ' The device back-ends. Their Shared text is the device name, the key into the program's
    ' translation tables. Compiling and uploading for the devices is done elsewhere.

    Public Class PropellerC
        Inherits vpwidget.compilerC
        Public Shared text As String = "Propeller"
        Public Sub New()
            name = text
        End Sub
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
        End Sub
    End Class

    Public Class nxtC
        Inherits vpwidget.compilerC
        Public Shared text As String = "NXT"
        Public Sub New()
            name = text
        End Sub
    End Class

    Public Class picaxeC
        Inherits vpwidget.compilerC
        Public Shared text As String = "PICAXE"
        Public Sub New()
            name = text
        End Sub
    End Class

    Public Class rpiC
        Inherits vpwidget.compilerC
        Public Shared text As String = "RPi"
        Public Sub New()
            name = text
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
            id = 256
        End Sub
    End Class
End Namespace
