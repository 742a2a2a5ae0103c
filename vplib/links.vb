Namespace vplib
    ''' <summary>
    ''' The link to the board: loads compiled images into the board on the device's port.
    ''' </summary>
    Public Class linkG
        Public Shared Sub disconnect()
            vpwidget.globals.extd.disconnectProp()
        End Sub

        ''' <summary>
        ''' loads the image d.fn into the board; False when it was not loaded.
        ''' </summary>
        Public Shared Function loadprop() As Boolean
            Return load(IO.File.ReadAllBytes(vpwidget.globals.d.fn))
        End Function

        ''' <summary>
        ''' compiles and loads the current program into the board; False when it was not compiled
        ''' or not loaded. Compile-only (how = vasmonly) loads nothing.
        ''' </summary>
        Public Shared Function link() As Boolean
            Dim d = vpwidget.globals.d
            vpwidget.ProgressD.upd("Compiling " & IO.Path.GetFileName(d.fn), 20)
            If Not d.compile(True) Then Return False
            If d.how = vpwidget.compilerC.doS.vasmonly Then Return True
            Return load(d.image)
        End Function

        ''' <summary>
        ''' Opens the device's port (which resets the board) and loads img, into EEPROM when
        ''' d.toEEPROM. The board's answer is kept in lresult.build; a failure is reported as the
        ''' error of lresult.
        ''' </summary>
        Private Shared Function load(ByVal img As Byte()) As Boolean
            Dim d = vpwidget.globals.d
            vpwidget.ProgressD.upd("Loading to port " & d.portd.name, 60)
            d.com.Close()
            d.com = vpwidget.globals.extd.getcom(d)
            Dim c As vpwidget.serialC = TryCast(d.com, vpwidget.serialC)
            If c Is Nothing Then
                d.lresult.Compile.Error = "No device found on port " & If(d.portd.name > "", d.portd.name, "(none chosen)")
                d.lresult.Compile.Detail = "Choose the port of the device (Device > Configure Com Port)."
                Return False
            End If
            d.lresult.build = c.upload(img, d.toEEPROM)
            If d.lresult.build.StartsWith("Error") Then
                d.lresult.Compile.Error = d.lresult.build
                Return False
            End If
            vpwidget.ProgressD.upd(d.lresult.build, 100)
            d.connected = True
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Uploads a .hex firmware file (f) to the board; msg tells the result.
    ''' </summary>
    Public Class arrayupload
        Public Shared f As String
        Public Shared msg As String

        Public Shared Sub doUp2()
            If Not IO.File.Exists(f) Then
                msg = "Firmware file not found: " & f
            ElseIf TypeOf vpwidget.globals.d.com Is vpwidget.serialC Then
                ' The loader that linkG.loadprop put into the board writes the firmware.
                msg = "Firmware " & IO.Path.GetFileName(f) & ": " & CType(vpwidget.globals.d.com, vpwidget.serialC).upload(IO.File.ReadAllBytes(f), True)
            Else
                msg = "Firmware not uploaded: no board link for " & IO.Path.GetFileName(f)
            End If
        End Sub
    End Class
End Namespace
