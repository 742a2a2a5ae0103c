' Network services: the XML-RPC and ROS blocks, the chat block, Online Learning, Report a Bug, a program
' opened by its web id and sharing. The web servers the program names are reached through the setting
' "webhost", here a server of the test on 127.0.0.1; XML-RPC clients post to the blocks' uri on 127.0.0.1.
Public Class NetTests
    ''' <summary>
    ''' Blocks put on the sheet by place; cleanup selects and deletes exactly these, then empties
    ''' the list, so each test removes only the blocks it added.
    ''' </summary>
    Private placed As New List(Of blockC)

    ' a web server on 127.0.0.1: keeps "METHOD path?query" and the body of each request
    Private Class server
        Implements IDisposable
        ''' <summary>
        ''' The listener is started in New and closed in Dispose, and closing it is what ends
        ''' serve's loop.
        ''' </summary>
        Private lis As New Net.HttpListener
        Public port As Integer
        ''' <summary>
        ''' Filled on the server thread under SyncLock got; each entry is the method and path with
        ''' query, a line feed, then the body read as UTF-8, e.g. "GET /ols/12b/3_7_11.12b?id=…"
        ''' followed by an empty body.
        ''' </summary>
        Public got As New List(Of String)
        ''' <summary>
        ''' Maps the request's AbsolutePath (no query) to the reply bytes, "1" by default; a test
        ''' replaces it before the program makes its request.
        ''' </summary>
        Public answer As Func(Of String, Byte()) = Function(p) Text.Encoding.ASCII.GetBytes("1")
        Sub New()
            port = freeport()
            lis.Prefixes.Add("http://127.0.0.1:" & port & "/")
            lis.Start()
            ' Requests are served on a background thread so the test thread stays free to drive
            ' the program, and the thread does not keep the process alive.
            Dim t As New Threading.Thread(AddressOf serve)
            t.IsBackground = True
            t.Start()
            ' Set on the program's thread through App.run; from here on the program's web requests
            ' go to this server, until Dispose sets "webhost" back to "".
            App.run(Sub() vplib.Globals.setstr("webhost", "127.0.0.1:" & port))
        End Sub
        Private Sub serve()
            ' After lis.Close, GetContext throws and the Catch leaves the loop; any other
            ' exception while answering, including one from answer, also ends serving.
            While lis.IsListening
                Try
                    Dim c = lis.GetContext
                    Dim body = New IO.StreamReader(c.Request.InputStream, Text.Encoding.UTF8).ReadToEnd
                    SyncLock got
                        got.Add(c.Request.HttpMethod & " " & c.Request.Url.PathAndQuery & vbLf & body)
                    End SyncLock
                    ' The request is recorded before the reply is written, so once a client call
                    ' has returned, its entry is already in got.
                    Dim b = answer(c.Request.Url.AbsolutePath)
                    c.Response.OutputStream.Write(b, 0, b.Length)
                    c.Response.Close()
                Catch
                    Exit While
                End Try
            End While
        End Sub
        Sub Dispose() Implements IDisposable.Dispose
            App.run(Sub() vplib.Globals.setstr("webhost", ""))
            lis.Close()
        End Sub
    End Class

    Private Shared Function freeport() As Integer
        ' Port 0 lets the system pick a free loopback port; it is read, then the listener is
        ' stopped so the caller can bind that port itself.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        freeport = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
    End Function
    ' an XML-RPC client: methodCall m with string parameters ps
    Private Shared Function rpc(uri As String, m As String, ParamArray ps() As String) As String
        ' m and each p go into the XML as they are, so they must hold no markup characters;
        ' rpc(uri, "get", "x") sends methodName get with one string param x, rpc(uri, "list", "")
        ' one empty param, and rpc(uri, "nope") empty params.
        Dim x = "<?xml version=""1.0""?><methodCall><methodName>" & m & "</methodName><params>" &
            String.Join("", ps.Select(Function(p) "<param><value><string>" & p & "</string></value></param>")) & "</params></methodCall>"
        Using wc As New Net.WebClient
            wc.Headers("Content-Type") = "text/xml"
            ' UploadString posts and returns the reply as text; a refused connection or an error
            ' status throws a WebException, which the last assertion of the XML-RPC test expects.
            Return wc.UploadString(uri, x)
        End Using
    End Function
    Private Shared Function alltexts(c As Control) As IEnumerable(Of Control)
        ' Depth first: each child, then all its descendants; c itself is not in the result.
        Return c.Controls.Cast(Of Control).SelectMany(Function(k) {k}.Concat(alltexts(k)))
    End Function
    Private Shared Function member(f As Object, n As String) As Object
        ' A non-public instance property read by reflection; if there is none, GetProperty gives
        ' Nothing and GetValue throws.
        Return f.GetType.GetProperty(n, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)
    End Function
    Private Shared Function webid(s As String) As String
        ' "_" and the Base64 of the ASCII text with its "=" padding cut; the tests pass fields
        ' joined by "|", such as "3|7|11|Blinker".
        Return "_" & Convert.ToBase64String(Text.Encoding.ASCII.GetBytes(s)).TrimEnd("="c)
    End Function

    Private Function place(cls As String, after As blockC, ParamArray vals() As String) As blockC
        ' Each value in vals sets the parameter of the same index; the block goes into slot 0 of
        ' after and is recorded for cleanup.
        drag.createfromlib(mlib.find(cls), New Point(100, 100))
        Dim b As blockC = drag.fgndItems(0)
        For i = 0 To vals.Length - 1
            action.doparam(b.bParam(i), vals(i), -1, True, True)
        Next
        If after IsNot Nothing Then action.insertb(b, after, 0)
        placed.Add(b)
        Return b
    End Function
    Private Sub cleanup()
        App.run(Sub()
                    ' The run is stopped before its blocks are deleted; then windows close from
                    ' the top of winStack down, and the loop ends only once each close takes its
                    ' window off the stack.
                    mm.doCmd("Stop")
                    selected.Clear()
                    selected.AddRange(placed)
                    sheet.doCmd("Delete")
                    While App.form.winStack.Count > 0
                        App.form.winStack(App.form.winStack.Count - 1).cc.close()
                    End While
                End Sub)
        ' Outside App.run so events keep being pumped while it waits up to 3000 ms for the
        ' emulator to stop.
        pumpUntil(Function() Not emulator.run, 3000)
        App.pump(300)
        placed.Clear()
    End Sub

    <Fact>
    Public Sub XmlRpcBlockServesListGetAndSetDuringASimulatedRun()
        ' A port free now becomes the block's own server address; the program listens there only
        ' while the block exists.
        Dim uri = "http://127.0.0.1:" & freeport() & "/"
        Try
            App.run(Sub()
                        Dim s = place("block.start", Nothing)
                        place("block.repeat", place("vars.set_var", s, "x", "5"))
                        place("gui.xmlrpc", Nothing, uri, "x")
                        curhw.runtype = runE.sim
                    End Sub)
            clickrun()
            Assert.Contains("<string>x</string>", rpc(uri, "list", ""))
            Dim x = ""
            ' Up to 80 tries 100 ms apart, about 8 s, for the running program's x to read 5.
            For i = 1 To 80
                x = rpc(uri, "get", "x")
                If x.Contains("<string>5</string>") Then Exit For
                App.pump(100)
            Next
            Assert.Contains("<string>5</string>", x)
            Assert.Contains("Variable not found:y", rpc(uri, "get", "y"))
            rpc(uri, "set", "x", "9")
            ' varCache is read on the program's thread, after the set call has returned.
            App.run(Sub() Assert.Equal("9", varCache("x")))
            ' an unknown method and a call that is no XML-RPC are answered with faults
            Assert.Contains("<name>faultString</name><value><string>no such method:nope", rpc(uri, "nope"))
            Using wc As New Net.WebClient
                ' A body that is no methodCall at all.
                Assert.Contains("<fault>", wc.UploadString(uri, "hello"))
            End Using
        Finally
            cleanup()
        End Try
        ' deleting the block stops its server
        Assert.ThrowsAny(Of Net.WebException)(Function() rpc(uri, "list", ""))
    End Sub

    <Fact>
    Public Sub RosBlockAnswersNodeCalls()
        Dim uri = "http://127.0.0.1:" & freeport() & "/"
        Try
            App.run(Sub()
                        Dim b = place("gui.ros", Nothing, uri)
                        ' the poll of a run reads the block's values: it keeps the block live
                        drw.updateGui()
                        Assert.NotNull(b.cgui)
                    End Sub)
            ' publisherUpdate takes caller id, topic and a list of publisher URIs; an int 0 comes
            ' back in the reply.
            Assert.Contains("<value><int>0</int></value>", rpc(uri, "publisherUpdate", "/master", "/chatter", "http://127.0.0.1:1/"))
            Assert.Contains("<fault>", rpc(uri, "getPid", "/master"))
        Finally
            cleanup()
        End Try
    End Sub

    <Fact>
    Public Sub ChatBlockAnswersHelpStatusAndSetsVariables()
        Dim sent As New List(Of String)
        Try
            App.run(Sub()
                        ' The values are the variable name and the status text, with {0} taking
                        ' the value; the handler collects each message the block sends.
                        Dim g As skypeGUI = place("gui.skype", Nothing, "x", "x is {0}").cgui
                        AddHandler g.oSkype.MessageStatus, Sub(m, st) If st = SKYPE4COMLib.TChatMessageStatus.sent Then sent.Add(m.Body)
                        g.oSkype.deliver("friend", "?")
                        Assert.Contains("type '?' to get help", sent.Last)
                        g.oSkype.deliver("friend", "x=10")
                        Assert.Equal("Set x to 10", sent.Last)
                        Assert.Equal("10", varCache("x"))
                        ' A poll of the GUI blocks runs between setting x and asking for its
                        ' status.
                        drw.updateGui()
                        g.oSkype.deliver("friend", ".")
                        Assert.Equal("x is 10", sent.Last)
                        ' other text is only shown in the block; the user's own messages are not answered
                        g.oSkype.deliver("friend", "hello")
                        g.oSkype.deliver(g.oSkype.CurrentUserHandle, "?")
                        ' Three answers, for "?", "x=10" and "."; "hello" and the user's own "?"
                        ' add none.
                        Assert.Equal(3, sent.Count)
                    End Sub)
        Finally
            cleanup()
        End Try
    End Sub

    <Fact>
    Public Sub OnlineLearningUploadsTheProgramAndItsPicture()
        Using s As New server
            App.run(Sub()
                        tabC.doCmd("New")
                        place("vars.set_var", place("block.start", Nothing), "x", "5")
                        ' The web id's last field becomes the tab's name once Online Learning has
                        ' run.
                        curTab.web = New tabC.webc(webid("0|7|1|Lesson"))
                    End Sub)
            clickmenu("File", "Online Learning")
            App.run(Sub() Assert.Equal("Lesson", curTab.name))
            cleanup()
            App.run(Sub()
                        curTab.ischanged = False
                        tabC.doCmd("Close me")
                    End Sub)
            ' Single also checks that exactly one request reached the server.
            Dim r = s.got.Single
            Assert.StartsWith("POST /ols/ols2.php", r)
            Assert.Contains("name=""act""" & vbCrLf & vbCrLf & "Upload", r)
            Assert.Contains("name=""12B""; filename=", r)
            ' the program file is UTF-16 text
            Assert.Contains(String.Concat("hardware=".Select(Function(ch) ch & vbNullChar)), r)
            Assert.Contains("name=""Code""; filename=", r)
            ' The body is read as UTF-8, so the PNG signature's first byte 0x89 turns into U+FFFD
            ' before "PNG".
            Assert.Contains("Content-Type: image/png" & vbCrLf & vbCrLf & ChrW(&HFFFD) & "PNG", r)
        End Using
    End Sub

    <Fact>
    Public Sub ReportABugSendsTheReport()
        Using s As New server
            ' No window may be open before the menu item, so that the report form is the top of
            ' winStack.
            cleanup()
            clickmenu("Help", "Report a Bug")
            Dim f = CType(App.form.winStack.Last.cc, reportbug)
            ' its controls are shown in the main window
            xdotool(clickat(member(f, "descT"), New Point(50, 10)), "type ""it broke""", clickat(member(f, "authorT"), New Point(50, 10)), "type me")
            press(f, "OK_Button")
            App.run(Sub() Assert.Empty(App.form.winStack))
            Dim r = s.got.Single
            Assert.StartsWith("POST /download/mail.php", r)
            ' The form is URL-encoded: the space of "it broke" becomes "+".
            Assert.Contains("bug=it+broke", r)
            Assert.Contains("author=me&trace=", r)
        End Using
    End Sub

    <Fact>
    Public Sub AProgramOpensByItsWebId()
        Using s As New server
            ' Every path is answered with the bytes of a sample program file.
            s.answer = Function(p) IO.File.ReadAllBytes(IO.Path.Combine(extd.docsdir, "samples", "DemoBoard", "blink.12b"))
            App.run(Sub()
                        globals.gfn = webid("3|7|11|Blinker")
                        globals.loadgfn()
                        Assert.Equal("Blinker", curTab.name)
                        Assert.Equal("7", curTab.web.id)
                        Assert.NotEmpty(_blks)
                        curTab.ischanged = False
                        tabC.doCmd("Close me")
                    End Sub)
            ' The first three fields of the id name the file, joined by "_".
            Assert.StartsWith("GET /ols/12b/3_7_11.12b?id=", s.got.Single)
        End Using
    End Sub

    <Fact>
    Public Sub HelpMenuOpensTheGuideUpdatesWebsiteAndHelpInTheBrowser()
        ' the browser: xdg-open hands each address to $BROWSER, here a script that writes it down
        Dim log = IO.Path.GetTempFileName, br = log & ".sh"
        ' The script appends its first argument as a line of the log.
        IO.File.WriteAllText(br, "#!/bin/sh" & vbLf & "echo ""$1"" >> " & log & vbLf)
        Process.Start("chmod", "+x " & br).WaitForExit()
        Environment.SetEnvironmentVariable("BROWSER", br)
        Try
            cleanup()
            Dim i = 0
            For Each c In {"Guide", "updates", "website", "Help"}
                ' Help > the item of tag c
                xdotool(clickat(menu("Help")))
                xdotool(clickat(menu("Help").DropDownItems.Cast(Of ToolStripItem).First(Function(x) CStr(x.Tag) = c)))
                i += 1
                ' Each menu item adds one line; this waits up to 5 s for line i.
                pumpUntil(Function() IO.File.ReadAllLines(log).Length = i, 5000)
                App.run(Sub() Assert.Empty(App.form.winStack))
            Next
            Dim l = IO.File.ReadAllLines(log)
            ' The first three items open web addresses in the order of the tags.
            Assert.Equal({"http://vendor.example/products/tutorial.pdf", "http://vendor.example/products/", "http://localhost/"}, l.Take(3))
            ' xdg-open gives a local page by its path, or as a file:// address where it hands it on so
            Assert.Equal(IO.Path.Combine(extd.appdir, "help", "_welcome.htm"), Text.RegularExpressions.Regex.Replace(l(3), "^file:/+", "/"))
        Finally
            ' The variable is cleared even if an assertion fails.
            Environment.SetEnvironmentVariable("BROWSER", Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub SharingIsRefusedToAnUnregisteredUser()
        Using s As New server
            App.run(Sub()
                        ' No registered user name is set, the case in which sharing is refused.
                        Assert.Equal("", vplib.Reg.getname())
                        Dim u As New uploadC
                        u.Show()
                        Application.DoEvents()
                        Assert.False(u.Visible)
                        Dim m = App.form.winStack.Last.cc
                        Assert.IsType(Of MessageBox2)(m)
                        Assert.Contains(alltexts(App.form), Function(t) t.Text.Contains("only registered users can share"))
                        m.close()
                    End Sub)
            cleanup()
            ' The refusal happens before any upload, so the server gets no request.
            Assert.Empty(s.got)
        End Using
    End Sub
End Class
