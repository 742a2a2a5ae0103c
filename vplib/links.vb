Namespace vplib
    ''' <summary>
    ''' The link to the board. Talking to a board is not done yet: loading and linking report
    ''' failure.
    ''' </summary>
    Public Class linkG
        Public Shared Sub disconnect()
            vpwidget.globals.extd.disconnectProp()
        End Sub

        ''' <summary>
        ''' loads the image d.fn into the board; False when it was not loaded.
        ''' </summary>
        Public Shared Function loadprop() As Boolean
            vpwidget.globals.extd.dbg("no board link to load " & vpwidget.globals.d.fn)
            Return False
        End Function

        ''' <summary>
        ''' compiles and loads the current program into the board; False when it was not loaded.
        ''' </summary>
        Public Shared Function link() As Boolean
            vpwidget.globals.extd.dbg("no board link to load " & vpwidget.globals.d.fn)
            Return False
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
            Else
                msg = "Firmware not uploaded: no board link for " & IO.Path.GetFileName(f)
            End If
        End Sub
    End Class
End Namespace
