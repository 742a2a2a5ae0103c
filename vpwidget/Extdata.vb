Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Text

Namespace vpwidget
    ''' <summary>
    ''' The environment: folders, mode flags, the devices, messages and small services for the
    ''' program and the libraries. The instance is globals.extd.
    ''' </summary>
    Public Class Extdata
        Public appdir As String = ""
        Public dir As String = ""
        Public docsdir As String = ""
        Public userdir As String = ""
        Public visdir As String = ""
        Public plugindir As String = ""
        Public parallaxDir As String = ""
        ' the program's web site; {0} is a file there ("tutorial.pdf"), "" the site itself (updates)
        Public weburl As String = "http://vendor.example/products/{0}"
        Public mtitle As String = ""
        Public idem As Boolean
        Public mac As Boolean
        Public mono As Boolean
        ' True while the program runs (its loops, the 10-second autosave among them, go on until
        ' close12 clears it).
        Public running As Boolean = True
        Public stepped As Boolean
        Public ts As Boolean
        Public paused As Integer
        Public mode As Integer
        Public autoscaledelay As Integer
        Public qslen As Integer
        Public samplehz As Integer
        Public timeSample As Double
        Public starttime As Date
        Public stresult As stresults
        Public gfxnull As Graphics
        Public centeredtext As StringFormat
        Public ldir As New List(Of String)
        Public devices As New Dictionary(Of String, compilerC)
        Public obj As New Dictionary(Of String, Object)
        Public allgraphs As New List(Of graphV)
        Public mainform As mform
        ''' <summary>
        ''' The object tree of the current device's source file d.fn (the files an archive of the
        ''' program holds): Name is the file's path; a child per object of its OBJ section
        ''' (name : "file") found in the search folders ldir, with the objects of that file.
        ''' </summary>
        Public ReadOnly Property spinObject As TreeNode
            Get
                If d Is Nothing OrElse Not File.Exists(d.fn) Then Return Nothing
                Return objtree(d.fn, New List(Of String))
            End Get
        End Property

        Private Function objtree(ByVal f As String, ByVal seen As List(Of String)) As TreeNode
            Dim n As New TreeNode(Path.GetFileName(f)) With {.Name = f}
            seen.Add(f)
            Dim inobj As Boolean
            For Each l As String In File.ReadAllLines(f)
                If Text.RegularExpressions.Regex.IsMatch(l, "^(CON|VAR|OBJ|PUB|PRI|DAT)\b", Text.RegularExpressions.RegexOptions.IgnoreCase) Then inobj = l.ToUpper.StartsWith("OBJ")
                Dim m As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(l, "^\s*\w+\s*(\[.*\])?\s*:\s*""([^""]+)""")
                If Not inobj OrElse Not m.Success Then Continue For
                Dim o As String = m.Groups(2).Value
                If Path.GetExtension(o) = "" Then o &= ".spin"
                For Each dr As String In ldir
                    Dim p As String = Path.Combine(dr, o)
                    If File.Exists(p) Then
                        If Not seen.Contains(p) Then n.Nodes.Add(objtree(p, seen))
                        Exit For
                    End If
                Next
            Next
            Return n
        End Function
        Public tv As New U_tv

        Private ReadOnly times As String() = {"1us", "10us", "100us", "1ms", "10ms", "100ms", "1s", "10s", "1m"}

        ''' <summary>
        ''' Sets the folders (see the shared layout: appdir is the app folder beside the exe) and
        ''' the platform flags.
        ''' </summary>
        Public Sub New()
            mono = Type.GetType("Mono.Runtime") IsNot Nothing
            mac = Environment.OSVersion.Platform = PlatformID.MacOSX OrElse (mono AndAlso Directory.Exists("/Applications") AndAlso Directory.Exists("/System/Library"))
            Dim exedir As String = Path.GetDirectoryName(GetType(Extdata).Assembly.Location)
            appdir = Path.Combine(exedir, "app")
            plugindir = appdir
            docsdir = Path.Combine(appdir, "docs")
            visdir = Path.Combine(appdir, "vis")
            parallaxDir = Path.Combine(appdir, "lib")
            userdir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "blocks")
            Try
                Directory.CreateDirectory(userdir)
            Catch ex As Exception
                Console.WriteLine("couldn't make user folder " & userdir & ":" & ex.Message)
            End Try
            dir = userdir
            gfxnull = Graphics.FromImage(New Bitmap(1, 1))
            centeredtext = New StringFormat
            centeredtext.Alignment = StringAlignment.Center
            ' Callers give the top of the text (blibrary.drawbutton: the button's top edge).
            centeredtext.LineAlignment = StringAlignment.Near
            samplehz = 100
            timeSample = 0.01
            stresult = stresults.ok
        End Sub

#Region "files"
        ''' <summary>
        ''' A new, unused file name with extension ext in the system's temp folder.
        ''' </summary>
        Public Shared Function gettemp(ByVal ext As String) As String
            If ext Is Nothing Then ext = ""
            If ext <> "" And Not ext.StartsWith(".") Then ext = "." & ext
            Return Path.Combine(Path.GetTempPath(), "blk" & Guid.NewGuid.ToString("N") & ext)
        End Function

        ''' <summary>
        ''' file relative to basedir (with the system's separator); file itself when it is on
        ''' another root.
        ''' </summary>
        Public Function GetRelativePath(ByVal basedir As String, ByVal file As String) As String
            If String.IsNullOrEmpty(basedir) Then Return file
            Dim b As String = Path.GetFullPath(basedir).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Dim f As String = Path.GetFullPath(file)
            Dim bu As New Uri(b), fu As New Uri(f)
            If bu.Scheme <> fu.Scheme Then Return file
            Dim r As String = Uri.UnescapeDataString(bu.MakeRelativeUri(fu).ToString)
            If Path.IsPathRooted(r) Then Return file
            Return r.Replace("/"c, Path.DirectorySeparatorChar)
        End Function

        ''' <summary>
        ''' The folder of file f.
        ''' </summary>
        Public Function getdir(ByVal f As String) As String
            If String.IsNullOrEmpty(f) Then Return ""
            Return Path.GetDirectoryName(f)
        End Function

        ''' <summary>
        ''' A new file name with extension ext in the user folder.
        ''' </summary>
        Public Function makeUFile(ByVal ext As String) As String
            If ext Is Nothing Then ext = ""
            If ext <> "" And Not ext.StartsWith(".") Then ext = "." & ext
            Dim i As Integer = 1
            Dim f As String
            Do
                f = Path.Combine(userdir, "untitled" & i & ext)
                i += 1
            Loop While File.Exists(f)
            Return f
        End Function

        ''' <summary>
        ''' A new, empty folder under the system's temp folder.
        ''' </summary>
        Public Function makeUTempDir() As String
            Dim f As String = Path.Combine(Path.GetTempPath(), "blk" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(f)
            Return f
        End Function

        ''' <summary>
        ''' The picture in file f; a relative name is looked for in dir, then in the vis folder.
        ''' Nothing if it can't be read.
        ''' </summary>
        Public Function getpic(ByVal f As String, ByVal dir As String) As Image
            If String.IsNullOrEmpty(f) Then Return Nothing
            Dim l As New List(Of String)
            If Path.IsPathRooted(f) Then
                l.Add(f)
            Else
                If Not String.IsNullOrEmpty(dir) Then l.Add(Path.Combine(dir, f))
                l.Add(Path.Combine(visdir, f))
            End If
            For Each p As String In l
                If File.Exists(p) Then
                    Try
                        ' A copy, so the file is not kept open.
                        Using im As Image = Image.FromFile(p)
                            Return New Bitmap(im)
                        End Using
                    Catch ex As Exception
                        dbg("couldn't read picture " & p & ":" & ex.Message)
                    End Try
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' A value kept for the user between sessions ("recent": the recent files joined with
        ''' ":*/"); Nothing if there is none.
        ''' </summary>
        Public Function getmy(ByVal key As String) As Object
            Dim v As String = Nothing
            If myvals().TryGetValue(key, v) Then Return v
            Return Nothing
        End Function

        ''' <summary>
        ''' Puts f first in the recent files (at most 10).
        ''' </summary>
        Public Sub addrecent(ByVal f As String)
            If String.IsNullOrEmpty(f) Then Return
            Dim l As New List(Of String)(split(CStr(getmy("recent")), ":*/"))
            l.RemoveAll(Function(x) x = "" OrElse String.Equals(x, f, StringComparison.OrdinalIgnoreCase))
            l.Insert(0, f)
            If l.Count > 10 Then l.RemoveRange(10, l.Count - 10)
            myvals()("recent") = joinc(l, ":*/")
            savemy()
        End Sub

        Private _my As Dictionary(Of String, String)
        Private Function myfile() As String
            Return Path.Combine(userdir, "recent.txt")
        End Function
        Private Function myvals() As Dictionary(Of String, String)
            If _my Is Nothing Then
                _my = New Dictionary(Of String, String)
                Try
                    If File.Exists(myfile) Then
                        For Each l As String In File.ReadAllLines(myfile)
                            Dim i As Integer = l.IndexOf("="c)
                            If i > 0 Then _my(l.Substring(0, i)) = l.Substring(i + 1)
                        Next
                    End If
                Catch ex As Exception
                    dbg("couldn't read " & myfile() & ":" & ex.Message)
                End Try
            End If
            Return _my
        End Function
        Private Sub savemy()
            Try
                File.WriteAllLines(myfile, myvals.Select(Function(kv) kv.Key & "=" & kv.Value).ToArray)
            Catch ex As Exception
                dbg("couldn't write " & myfile() & ":" & ex.Message)
            End Try
        End Sub
#End Region

#Region "messages"
        ''' <summary>
        ''' Shows txt to the user.
        ''' </summary>
        Public Sub msg(ByVal txt As String, ByVal title As String)
            Console.WriteLine(title & ": " & txt)
            MessageBox.Show(txt, title)
        End Sub

        ''' <summary>
        ''' Logs a problem with its exception and shows it to the user in the dialog panel, on the
        ''' window's thread.
        ''' </summary>
        Public Sub errmsg(ByVal ex As Exception, ByVal msg As String, Optional ByVal s As String = "")
            Console.Error.WriteLine(msg & If(s > "", " " & s, ""))
            If ex IsNot Nothing Then Console.Error.WriteLine(ex.ToString)
            Dim t As String = msg & If(s > "", " " & s, "") & If(ex IsNot Nothing, vbCrLf & ex.Message, "")
            Dim w As Control = TryCast(mainform, Control)
            If w IsNot Nothing AndAlso w.InvokeRequired Then
                w.BeginInvoke(Sub() MessageBox2.Show(t, "Error", MessageBoxButtons.OK, Nothing))
            Else
                MessageBox2.Show(t, "Error", MessageBoxButtons.OK, Nothing)
            End If
        End Sub

        Public Sub errTrace(ByVal ex As Exception)
            If ex IsNot Nothing Then Console.Error.WriteLine(ex.ToString)
        End Sub

        Public Sub dbg(ByVal s As String)
            Console.WriteLine(s)
            System.Diagnostics.Debug.WriteLine(s)
        End Sub

        ''' <summary>
        ''' Shows the text s in the system's text viewer (through a temp file).
        ''' </summary>
        Public Sub showfile(ByVal s As String)
            Dim f As String = gettemp(".txt")
            File.WriteAllText(f, s)
            opennotepad(f)
        End Sub

        ''' <summary>
        ''' Opens a url or file with the system's opener.
        ''' </summary>
        Public Sub openDos(ByVal url As String)
            Try
                If mono Then
                    Process.Start(If(mac, "open", "xdg-open"), """" & url & """")
                Else
                    Process.Start(url)
                End If
            Catch ex As Exception
                errmsg(ex, "couldn't open " & url)
            End Try
        End Sub

        ''' <summary>
        ''' Opens file s in a text editor: Notepad, which off Windows is the program "notepad" (a
        ''' stand-in, found in the current folder or on the PATH).
        ''' </summary>
        Public Sub opennotepad(ByVal s As String)
            Try
                Process.Start(If(mono, "notepad", "notepad.exe"), """" & s & """")
            Catch ex As Exception
                errmsg(ex, "couldn't open " & s)
            End Try
        End Sub

        Public Sub setclipboardtxt(ByVal s As String)
            Try
                If String.IsNullOrEmpty(s) Then Clipboard.Clear() Else Clipboard.SetText(s)
            Catch ex As Exception
                errmsg(ex, "couldn't set the clipboard")
            End Try
        End Sub

        ''' <summary>
        ''' Lets the window process its waiting events.
        ''' </summary>
        Public Sub doevent()
            Application.DoEvents()
        End Sub
#End Region

#Region "drawing and menus"
        Public Function MeasureString(ByVal s As String, ByVal f As Font) As SizeF
            SyncLock gfxnull
                Return gfxnull.MeasureString(s, f)
            End SyncLock
        End Function

        ''' <summary>
        ''' Sets font f on menu m and all its items.
        ''' </summary>
        Public Sub domenui(ByVal m As ToolStripMenuItem, ByVal f As Font)
            m.Font = f
            For Each it As ToolStripItem In m.DropDownItems
                it.Font = f
                If TypeOf it Is ToolStripMenuItem Then domenui(CType(it, ToolStripMenuItem), f)
            Next
        End Sub

        ''' <summary>
        ''' Adds the documents of the docs folder (pdf, html) to help menu m; each opens with the
        ''' system's viewer.
        ''' </summary>
        Public Sub addparallaxhelp(ByVal m As ToolStripMenuItem)
            If Not Directory.Exists(docsdir) Then Return
            Dim fl = Directory.GetFiles(docsdir).Where(Function(f) {".pdf", ".htm", ".html"}.Contains(Path.GetExtension(f).ToLower)).OrderBy(Function(f) f).ToList
            If fl.Count = 0 Then Return
            m.DropDownItems.Add(New ToolStripSeparator)
            For Each f As String In fl
                Dim fn As String = f
                Dim it As New ToolStripMenuItem(Path.GetFileNameWithoutExtension(f))
                AddHandler it.Click, Sub(sender, e) openDos(fn)
                m.DropDownItems.Add(it)
            Next
        End Sub

        ''' <summary>
        ''' Puts image im on the clipboard.
        ''' </summary>
        Public Sub pasteimg(ByVal im As Image)
            Try
                Clipboard.SetImage(im)
            Catch ex As Exception
                errmsg(ex, "couldn't copy the picture")
            End Try
        End Sub

        ''' <summary>
        ''' The time scales a graph offers.
        ''' </summary>
        Public Function getTimes() As String()
            Return CType(times.Clone, String())
        End Function
#End Region

#Region "devices"
        ''' <summary>
        ''' Makes the device called nick (of platform a, or of the current platform when a is "")
        ''' the current one, globals.d. A device of another platform is replaced by a new one.
        ''' </summary>
        Public Sub switchdevice(ByVal a As String, ByVal nick As String)
            If a Is Nothing Then a = ""
            If a = "" And d IsNot Nothing Then a = d.name
            Dim cur As compilerC = Nothing
            If devices.TryGetValue(nick, cur) AndAlso (cur.name = a) Then
                globals.d = cur
                Return
            End If
            If cur IsNot Nothing Then cur.dispose2()
            Dim n As compilerC = makedevice(a)
            n.name = a
            n.nick = nick
            If d IsNot Nothing Then n.portd = d.portd
            devices(nick) = n
            globals.d = n
        End Sub

        ''' <summary>
        ''' A new device of platform a: the loaded compilerC class whose Shared text is a, else a
        ''' plain compilerC.
        ''' </summary>
        Private Function makedevice(ByVal a As String) As compilerC
            For Each asm As Assembly In AppDomain.CurrentDomain.GetAssemblies
                Dim tl As Type()
                Try
                    tl = asm.GetTypes
                Catch ex As ReflectionTypeLoadException
                    tl = ex.Types.Where(Function(t) t IsNot Nothing).ToArray
                Catch
                    Continue For
                End Try
                For Each t As Type In tl
                    If t.IsAbstract OrElse Not t.IsSubclassOf(GetType(compilerC)) Then Continue For
                    Dim f As FieldInfo = t.GetField("text", BindingFlags.Public Or BindingFlags.Static)
                    If f Is Nothing OrElse Not String.Equals(CStr(f.GetValue(Nothing)), a, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Return CType(Activator.CreateInstance(t), compilerC)
                Next
            Next
            Return New compilerC
        End Function

        ''' <summary>
        ''' Closes every device (at the end of the session).
        ''' </summary>
        Public Sub enddevices()
            For Each dv As compilerC In devices.Values.ToList
                Try
                    dv.dispose2()
                Catch ex As Exception
                    errmsg(ex, "problem closing device " & dv.nick)
                End Try
            Next
        End Sub

        ''' <summary>
        ''' The link to device d: the serial link to the board on its port (opening it resets the
        ''' board), else the plain link (no device is connected). A simulator run puts its
        ''' simulated link in place of it.
        ''' </summary>
        Public Function getcom(ByVal d As compilerC) As U_com
            Dim c As U_com = serialC.open(d.portd.port)
            If c Is Nothing Then c = New U_com
            c.myd = d
            Return c
        End Function

        ''' <summary>
        ''' Links the live values of device d to the program once its cfg is processed.
        ''' </summary>
        Public Sub finishcfg(ByVal d As compilerC)
            d.connected = True
            starttime = Now
        End Sub

        ''' <summary>
        ''' Starts (again) the exchange of live values with the current device. Without b the paused
        ''' run goes on: its output and live values stay.
        ''' </summary>
        Public Sub connectProp(Optional ByVal b As Boolean = True)
            running = True
            If b Then paused = 0
            If b AndAlso d.com IsNot Nothing Then d.com.InitStream()
            If TypeOf d.com Is serialC OrElse TypeOf d.com Is simulateC Then d.connected = True
            d.livevalues = d.haslivevalues
        End Sub

        ''' <summary>
        ''' Ends the exchange of live values with the current device.
        ''' </summary>
        Public Sub disconnectProp()
            d.connected = False
            d.livevalues = False
            If d.com IsNot Nothing Then d.com.Close()
        End Sub

        ''' <summary>
        ''' Sets variable number addr of the current device to v.
        ''' </summary>
        Public Sub send(ByVal addr As Integer, ByVal v As Integer, ByVal b As Boolean)
            If addr >= 0 AndAlso addr < d.dat.ch.Count Then d.dat.ch(addr).strval = v.ToString
            If TypeOf d.com Is serialC Then CType(d.com, serialC).board.setvar(addr, v)
        End Sub

        Public Sub sendStrToCh(ByVal ch As extch, ByVal v As String)
            If ch IsNot Nothing Then ch.strval = v
            If ch IsNot Nothing AndAlso TypeOf d.com Is serialC Then CType(d.com, serialC).board.setvar(d.dat.ch.IndexOf(ch), vali(v))
        End Sub

        ''' <summary>
        ''' Sends character c to the device's terminal input.
        ''' </summary>
        Public Sub sendterm(ByVal c As Integer, ByVal b As Boolean)
            If d.com IsNot Nothing Then d.com.rxchar(c)
        End Sub

        ''' <summary>
        ''' What the device wrote to its terminal, from position idx on.
        ''' </summary>
        Public Function getterminal(ByVal idx As Integer) As String
            If d.com Is Nothing Then Return ""
            Return d.com.terminaltext(idx)
        End Function
#End Region

#Region "network"
        ''' <summary>
        ''' Posts the fields nvc and the files as multipart/form-data to url; returns the answer.
        ''' </summary>
        Public Function HttpUploadFile(ByVal url As String, ByVal nvc As System.Collections.Specialized.NameValueCollection, ByVal files As List(Of fileitem)) As String
            Dim boundary As String = "----------" & DateTime.Now.Ticks.ToString("x")
            Dim req As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            req.ContentType = "multipart/form-data; boundary=" & boundary
            req.Method = "POST"
            Using ms As New MemoryStream
                Dim wr = Sub(s As String)
                             Dim b = Encoding.UTF8.GetBytes(s)
                             ms.Write(b, 0, b.Length)
                         End Sub
                If nvc IsNot Nothing Then
                    For Each k As String In nvc.Keys
                        wr(String.Format("--{0}{1}Content-Disposition: form-data; name=""{2}""{1}{1}{3}{1}", boundary, vbCrLF, k, nvc(k)))
                    Next
                End If
                If files IsNot Nothing Then
                    For Each f As fileitem In files
                        wr(String.Format("--{0}{1}Content-Disposition: form-data; name=""{2}""; filename=""{3}""{1}Content-Type: {4}{1}{1}", boundary, vbCrLF, f.name, f.filename, f.contenttype))
                        ms.Write(f.data, 0, f.data.Length)
                        wr(vbCrLF)
                    Next
                End If
                wr("--" & boundary & "--" & vbCrLF)
                req.ContentLength = ms.Length
                Using rs As Stream = req.GetRequestStream
                    ms.WriteTo(rs)
                End Using
            End Using
            Using resp As WebResponse = req.GetResponse
                Using sr As New StreamReader(resp.GetResponseStream)
                    Return sr.ReadToEnd
                End Using
            End Using
        End Function
#End Region

        ''' <summary>
        ''' A file to upload: read when it is made, so the file may be deleted afterwards.
        ''' </summary>
        Public Class fileitem
            Public name As String
            Public filename As String
            Public contenttype As String = "application/octet-stream"
            Public data As Byte()

            Public Sub New(ByVal a As String, ByVal b As String)
                name = a
                filename = Path.GetFileName(b)
                data = File.ReadAllBytes(b)
                If Path.GetExtension(b).ToLower = ".png" Then contenttype = "image/png"
            End Sub

            Public Sub New(ByVal a As String, ByVal b As Image)
                name = a
                filename = a & ".png"
                contenttype = "image/png"
                Using ms As New MemoryStream
                    b.Save(ms, Imaging.ImageFormat.Png)
                    data = ms.ToArray
                End Using
            End Sub
        End Class

        ''' <summary>
        ''' A plug-in object that takes part in the run phases (dothis(phase, data)).
        ''' </summary>
        Public Class doer
            Public Overridable Sub dothis(ByVal i As Integer, ByVal o As Object)
            End Sub
        End Class
    End Class

    ''' <summary>
    ''' The video frame buffer.
    ''' </summary>
    Public Class U_tv
        Public data As Byte() = New Byte() {}
        Public len As Integer
    End Class
End Namespace
