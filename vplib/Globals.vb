Imports System.IO
Imports System.Text

Namespace vplib
    ''' <summary>
    ''' Shared fonts, owner controls, the settings store and file dialogs.
    ''' </summary>
    Public Module Globals
        ' The fonts are built by the program's makefonts; until then they are the default font.
        Public bfont As Font = SystemFonts.DefaultFont
        Public bbfont As Font = SystemFonts.DefaultFont
        Public bcfont As Font = SystemFonts.DefaultFont
        Public bfonts As Font = SystemFonts.DefaultFont
        Public bifont As Font = SystemFonts.DefaultFont
        Public bbifont As Font = SystemFonts.DefaultFont
        Public biufont As Font = SystemFonts.DefaultFont
        Public bufont As Font = SystemFonts.DefaultFont
        Public headerf As Font = SystemFonts.DefaultFont
        Public bfonth As Integer
        Public bfonth2 As Integer
        Public bcfonth As Integer

        ' owner controls: the worksheet and the main form
        Public md As Control
        Public mf As Form
        Public gr As Control
        Public dialogC As Control
        Public globalgfx As Graphics = Graphics.FromImage(New Bitmap(1, 1))

        ' trace lines written since start, for bug reports
        Private tracelog As New StringWriter()
        Private tracelistener As New TextWriterTraceListener(tracelog)
        Private traceon As Boolean = addtracer()

        Private Function addtracer() As Boolean
            System.Diagnostics.Trace.Listeners.Add(tracelistener)
            Return True
        End Function

        Public Function getTrace() As String
            tracelistener.Flush()
            Return tracelog.ToString()
        End Function

        ' The web servers the program names (Online Learning, shared and web programs, bug
        ' reports) are reached at the setting "webhost" (host:port, e.g. 127.0.0.1:8099) when it
        ' is set; the path and query stay as they are.
        Private webon As Boolean = addwebhosts()

        Private Function addwebhosts() As Boolean
            For Each h As String In {"ols.example", "programs.example", "programshare.example", "bugreports.example"}
                System.Net.WebRequest.RegisterPrefix("http://" & h & "/", New webhostC)
            Next
            Return True
        End Function

        Private Class webhostC
            Implements System.Net.IWebRequestCreate
            Public Function Create(ByVal uri As Uri) As System.Net.WebRequest Implements System.Net.IWebRequestCreate.Create
                Dim h As String = getstr("webhost")
                If h > "" Then uri = New Uri("http://" & h & uri.PathAndQuery)
                Return System.Net.WebRequest.CreateDefault(uri)
            End Function
        End Class

#Region "settings"
        ' The settings are kept as name=value lines in a plain file in the user folder; read at
        ' first use, written on every set.
        Private settings As Dictionary(Of String, String)

        Private Function settingsfile() As String
            Return Path.Combine(vpwidget.globals.extd.userdir, "settings.txt")
        End Function

        Private Function esc(ByVal s As String) As String
            Return s.Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n")
        End Function

        Private Function unesc(ByVal s As String) As String
            Dim sb As New StringBuilder()
            Dim i As Integer = 0
            While i < s.Length
                If s(i) = "\"c AndAlso i + 1 < s.Length Then
                    i += 1
                    Select Case s(i)
                        Case "r"c : sb.Append(vbCr)
                        Case "n"c : sb.Append(vbLf)
                        Case Else : sb.Append(s(i))
                    End Select
                Else
                    sb.Append(s(i))
                End If
                i += 1
            End While
            Return sb.ToString()
        End Function

        Private Function store() As Dictionary(Of String, String)
            If settings Is Nothing Then
                settings = New Dictionary(Of String, String)
                Try
                    Dim f As String = settingsfile()
                    If File.Exists(f) Then
                        For Each l As String In File.ReadAllLines(f)
                            Dim i As Integer = l.IndexOf("="c)
                            If i > 0 Then settings(l.Substring(0, i)) = unesc(l.Substring(i + 1))
                        Next
                    End If
                Catch ex As Exception
                    Console.WriteLine("couldn't read settings:" & ex.Message)
                End Try
            End If
            Return settings
        End Function

        Private Sub savesettings()
            Try
                Dim f As String = settingsfile()
                Directory.CreateDirectory(Path.GetDirectoryName(f))
                Dim l As New List(Of String)
                For Each kv In store()
                    l.Add(kv.Key & "=" & esc(kv.Value))
                Next
                File.WriteAllLines(f, l.ToArray())
            Catch ex As Exception
                Console.WriteLine("couldn't save settings:" & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' values of settings a new user has before any is saved (scale: the code picture's zoom).
        ''' </summary>
        Private ReadOnly defaults As New Dictionary(Of String, String) From {{"scale", "1"}}

        Public Function getstr(ByVal name As String) As String
            Dim v As String = Nothing
            If store().TryGetValue(name, v) Then Return v
            If defaults.TryGetValue(name, v) Then Return v
            Return ""
        End Function

        Public Sub setstr(ByVal name As String, ByVal v As String)
            store()(name) = If(v, "")
            savesettings()
        End Sub

        ''' <summary>
        ''' The RobotSim address "localip:port,remoteip:port", kept as the setting "simaddr"; by
        ''' default both ends are on this machine.
        ''' </summary>
        Public Property simaddr As String
            Get
                Dim s As String = getstr("simaddr")
                Return If(s > "", s, "127.0.0.1:13000,127.0.0.1:13001")
            End Get
            Set(ByVal v As String)
                setstr("simaddr", v)
            End Set
        End Property

        Public Function getflag(ByVal name As String) As Boolean
            Return getstr("flag." & name) = "1"
        End Function

        Public Sub setflag(ByVal name As String, ByVal v As Boolean)
            setstr("flag." & name, If(v, "1", "0"))
        End Sub

        Public Function getETC(ByVal name As String) As String
            Return getstr("etc." & name)
        End Function

        ''' <summary>
        ''' isdefault: a default (from a hardware file) that does not replace a stored value.
        ''' </summary>
        Public Sub setETC(ByVal name As String, ByVal v As String, ByVal isdefault As Boolean)
            If isdefault AndAlso store().ContainsKey("etc." & name) Then Return
            setstr("etc." & name, v)
        End Sub

        Public Sub setMy(ByVal name As String, ByVal v As String)
            setstr(name, v)
        End Sub

        Public Sub savemy(ByVal name As String, ByVal v As String)
            setstr(name, v)
        End Sub

        ''' <summary>
        ''' the session on closing: custom settings, window size (-1,-1 when not normal) and place,
        ''' port, hardware, folder, user level and run type.
        ''' </summary>
        Public Sub setMy(ByVal custom As String, ByVal sz As Size, ByVal loc As Point, ByVal portcfg As String, ByVal hw As String, ByVal dir As String, ByVal ulevel As Integer, ByVal runtype As vpwidget.runE)
            Dim s = store()
            s("custom") = If(custom, "")
            s("size") = sz.Width & "," & sz.Height
            s("location") = loc.X & "," & loc.Y
            s("port") = If(portcfg, "")
            s("hwfile") = If(hw, "")
            s("dir") = If(dir, "")
            s("ulevel") = CStr(ulevel)
            s("runtype") = CStr(CInt(runtype))
            savesettings()
        End Sub

        ''' <summary>
        ''' puts the main window back to its saved size and place; -1,-1 means maximized.
        ''' </summary>
        Public Sub getmy(ByVal m As vpwidget.mform)
            Dim f As Form = TryCast(m, Form)
            If f Is Nothing Then Return
            Dim sz() As String = getstr("size").Split(","c)
            Dim lc() As String = getstr("location").Split(","c)
            If sz.Length = 2 Then
                Dim w As Integer = CInt(Val(sz(0))), h As Integer = CInt(Val(sz(1)))
                If w = -1 AndAlso h = -1 Then
                    f.WindowState = FormWindowState.Maximized
                ElseIf w > 100 AndAlso h > 100 Then
                    f.Size = New Size(w, h)
                End If
            End If
            If lc.Length = 2 Then
                Dim p As New Point(CInt(Val(lc(0))), CInt(Val(lc(1))))
                ' only a place that is on a screen
                For Each sc As Screen In Screen.AllScreens
                    If sc.WorkingArea.Contains(p) Then
                        f.StartPosition = FormStartPosition.Manual
                        f.Location = p
                        Exit For
                    End If
                Next
            End If
        End Sub
#End Region

#Region "files"
        ''' <summary>
        ''' a file name made from a path: every character not allowed in a file name becomes "_".
        ''' </summary>
        Public Function GetSafeFileName(ByVal f As String) As String
            If f Is Nothing Then Return ""
            Dim sb As New StringBuilder(f)
            Dim bad As New List(Of Char)(Path.GetInvalidFileNameChars())
            bad.AddRange({":"c, "\"c, "/"c})
            For i As Integer = 0 To sb.Length - 1
                If bad.Contains(sb(i)) Then sb(i) = "_"c
            Next
            Return sb.ToString()
        End Function

        Public Function getFile(ByVal filter As String, ByVal save As Boolean) As String
            Return getFile("", "", filter, save)
        End Function

        ''' <summary>
        ''' open or save dialog; "" when cancelled.
        ''' </summary>
        Public Function getFile(ByVal dir As String, ByVal fn As String, ByVal filter As String, ByVal save As Boolean) As String
            Dim dlg As FileDialog
            If save Then dlg = New SaveFileDialog() Else dlg = New OpenFileDialog()
            Using dlg
                dlg.Filter = filter
                If fn > "" Then
                    If Path.GetDirectoryName(fn) > "" Then
                        dlg.InitialDirectory = Path.GetDirectoryName(fn)
                    End If
                    dlg.FileName = Path.GetFileName(fn)
                End If
                If dir > "" Then dlg.InitialDirectory = dir
                If dlg.ShowDialog(mf) = DialogResult.OK Then Return dlg.FileName
            End Using
            Return ""
        End Function

        Public Function savefile(ByVal fn As String, ByVal filter As String, ByVal b As Boolean) As String
            Return getFile("", fn, filter, True)
        End Function

        ''' <summary>
        ''' posts the fields as a form to url.
        ''' </summary>
        Public Sub upload(ByVal arr As Dictionary(Of String, String), ByVal url As String)
            Try
                Dim nvc As New System.Collections.Specialized.NameValueCollection()
                For Each kv In arr
                    nvc.Add(kv.Key, kv.Value)
                Next
                Using wc As New System.Net.WebClient()
                    wc.UploadValues(url, "POST", nvc)
                End Using
            Catch ex As Exception
                vpwidget.globals.extd.msg("Could not send: " & ex.Message, "Upload")
            End Try
        End Sub
#End Region
    End Module
End Namespace
