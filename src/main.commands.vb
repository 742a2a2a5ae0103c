Imports System.IO
Partial Public Class main
    Public inmsg As Boolean

    ' WM_SETREDRAW (11) for render; never called under mono.
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' Startup of the editor window: device data, toolbar, library, then the menus are wired to
    ''' doCmd. runOnce follows on the first Activated (or Shown).
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        globals.load12(Me)
        BuildForm()
        Init12B()

        ' Leaf items without a handler of their own run their Tag or Text through doCmd. The top
        ' menus are not wired: "Debug" and "Help" are commands of their own.
        For Each t As ToolStripMenuItem In MenuStrip1.Items
            For Each it As ToolStripItem In t.DropDownItems
                Dim m As ToolStripMenuItem = TryCast(it, ToolStripMenuItem)
                If m Is Nothing Then Continue For
                If m Is PreferencesToolStripMenuItem Or m Is FontToolStripMenuItem Then Continue For
                ' Parents whose items are filled in later by buildfilemenu and the File click.
                If m Is SampleStripMenuItem2 Or m Is TutorialStripMenuItem Or m Is RecentFilesToolStripMenuItem Then Continue For
                AddHandler m.Click, AddressOf doCmd
            Next
        Next

        ' Items that only work on blocks are greyed out while the text editor is shown.
        txtmodedim.AddRange(New ToolStripMenuItem() {SampleStripMenuItem2, TutorialStripMenuItem, CommunityToolStripMenuItem, ImportBlocksToolStripMenuItem, PrintToolStripMenuItem, FontToolStripMenuItem, DCode, DebugIn12BlocksToolStripMenuItem, PauseConnectionToolStripMenuItem, SetBreakpointToolStripMenuItem, SingleStepToolStripMenuItem, InsertTerminalToolStripMenuItem, InsertViewValuesToolStripMenuItem, InsertGraphToolStripMenuItem})
        BlocksToolStripMenuItem.Enabled = False

        savetimer.IsBackground = True
        savetimer.Start()
    End Sub

    ''' <summary>
    ''' Without a window manager (as under Xvfb) Activated may never come, and a mouse move over the
    ''' sheet can come before a posted runOnce. So if no activation came first, Shown runs it at once.
    ''' </summary>
    Private Sub main_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        If first Then
            first = False
            runOnce()
        End If
    End Sub

    ''' <summary>
    ''' The command dispatcher of menus, toolbar and callers. Returns False for a command it does
    ''' not know, or while another command is still running.
    ''' </summary>
    Public Function doCmd(ByVal cmd As String) As Boolean
        If incmd Then Return False
        If recCmds.rec Then recCmds.cmds.Add("c," & cmd)
        ' The text editor does its own editing and file commands.
        If intxt Then
            Select Case cmd
                Case "New", "Open", "Save", "Save As", "Close", "Undo", "Redo", "Cut", "Copy", "Paste", "Delete", "Select All", "Find"
                    incmd = True
                    Try
                        Return vs.docmd(cmd)
                    Finally
                        incmd = False
                    End Try
            End Select
        End If
        incmd = True
        Try
            Select Case cmd
                Case "New"
                    tabC.doCmd("New")
                Case "Open"
                    doopen()
                Case "Save"
                    dosave()
                Case "Save As"
                    doSaveAs()
                Case "Close"
                    tabC.closet()
                Case "ols"
                    globals.saveOLS()
                Case "Import Blocks"
                    Using c As New editImportC
                        showdialog2(c)
                    End Using
                Case "Print"
                    doPrint()
                Case "Exit"
                    Me.Close()
                Case "Test"
                    autotestF = New autotestFC
                    autotestF.Show()
                Case "AutoSave"
                    doautosave()
                Case "Undo"
                    action.undo(True)
                Case "Redo"
                    action.redo(True)
                Case "Cut", "Copy", "Paste", "Delete", "Select All"
                    sheet.doCmd(cmd)
                Case "Find"
                    If findv Is Nothing OrElse findv.IsDisposed Then findv = New findC
                    findv.init()
                    findv.Show(Me)
                Case "Code"
                    viewcode()
                Case "DCode"
                    ' The code as a debug run compiles it.
                    Dim dbg As Boolean = vpwidget.globals.d.debugg
                    vpwidget.globals.d.debugg = True
                    Try
                        gencode()
                    Finally
                        vpwidget.globals.d.debugg = dbg
                    End Try
                Case "GenCode"
                    gencode()
                Case "Blocks"
                    If intxt Then showblks()
                Case "Run"
                    vpwidget.globals.d.debugg = False
                    dorun("Run", curhw.runtype)
                Case "Burn to EEPROM", "Burn"
                    vpwidget.globals.d.debugg = False
                    dorun("Burn to EEPROM", 0)
                Case "Control Device", "Control"
                    ' Connects in the background like dorun, then opens the Control dialog.
                    incmd = False
                    InteractC.run()
                Case "Compile"
                    dorun("Compile", 0)
                Case "Stop Device", "Stop"
                    incmd = False
                    srv.dostop()
                Case "Reset Hardware"
                    ' Opening the port again resets the device; a simulator run keeps its simulated link.
                    If TypeOf vpwidget.globals.d.com Is simulateC Then
                        extd.getcom(vpwidget.globals.d)
                    Else
                        vpwidget.globals.d.com.Close()
                        vpwidget.globals.d.com = extd.getcom(vpwidget.globals.d)
                    End If
                Case "Connect/Disconnect"
                    If vpwidget.globals.d.connected Then
                        extd.disconnectProp()
                    Else
                        extd.connectProp()
                    End If
                Case "Disconnect"
                    extd.disconnectProp()
                    vpwidget.globals.d.com.Close()
                Case "Port Manager"
                    PortManager.showports("")
                Case "Hardware Manager"
                    Using c As New hardware
                        showdialog2(c)
                    End Using
                Case "Mode"
                    Using c As New runM
                        showdialog2(c)
                    End Using
                Case "Debug"
                    vpwidget.globals.d.debugg = True
                    startdbg()
                Case "Pause Connection", "Pause"
                    If state2 = "paused" Then
                        extd.paused = 0
                        srv.poke("run", "")
                        updstat("-")
                    ElseIf extd.paused > 0 Or extd.stepped Then
                        ' Stopped at a breakpoint or stepping: the program goes on.
                        extd.stepped = False
                        extd.paused = 0
                        updstat("-")
                    Else
                        srv.poke("pause", "")
                        extd.paused = 1
                        updstat("Paused")
                    End If
                Case "Clear Breakpoints"
                    For Each b As blockC In _blks
                        b.clearbk()
                    Next
                    If vpwidget.globals.d.id = devcodes.arduino Then
                        CType(vpwidget.globals.d, arduinoC).setbkpt(blockC.getbrk())
                    End If
                    sheet.dorefresh("breakpoints", False)
                Case "Single Step"
                    emulatorglob.emu.sstep = True
                    emulatorglob.emu.dostep = True
                Case "Insert Terminal"
                    insert(guiclas("terminal"))
                Case "Insert View Values"
                    insert(guiclas("values"))
                Case "Insert Graph"
                    insert(guiclas("graph"))
                Case "Help"
                    extd.openDos("file:///" & pcmb(extd.appdir, "help", "_welcome.htm"))
                Case "Guide"
                    extd.openDos(String.Format(extd.weburl, "tutorial.pdf"))
                Case "Register"
                    Register.register(Register.rgstrgetAbout() & vbCrLf)
                Case "updates"
                    ' The web site offers the current version.
                    extd.openDos(String.Format(extd.weburl, ""))
                Case "Report a Bug"
                    doReportBug()
                Case "website"
                    extd.openDos(curhw.getvar("website"))
                Case "About"
                    Using c As New About
                        showdialog2(c)
                    End Using
                Case "Tab"
                    tabC.switchrandom()
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            extd.errmsg(ex, "Problem performing:" & cmd)
        Finally
            incmd = False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Runs, burns or compiles in the background; other commands (Pause, Stop) stay available
    ''' meanwhile.
    ''' </summary>
    Private Function dorun(ByVal m As String, ByVal rt As runE) As Boolean
        incmd = False
        Return srv.dorun(m, rt)
    End Function

    ''' <summary>
    ''' Writes the tab's code to a file and opens it in the text editor. The tab watches the file,
    ''' so changes made there can be reloaded as blocks.
    ''' </summary>
    Private Sub viewcode()
        Dim fn As String = curhw.fname(extd.makeUTempDir(), "")
        codeGenC.save12b(fn, curTab.dir)
        vsrc0.viewcode(fn, curTab.name, True)
        Dim v As New vcc
        v.tab = curTab
        v.file = fn
        v.d = File.GetLastWriteTime(fn)
        curTab.viewcodef = v
    End Sub

    ''' <summary>
    ''' Shows the file that Run would compile.
    ''' </summary>
    Private Sub gencode()
        Dim o As String = ""
        UIcodeGen.initui()
        If UIcodeGen.makeimg(o) Then vsrc0.viewcode(vpwidget.globals.d.fn, "", False)
    End Sub

    ''' <summary>
    ''' Class of the first library block drawn by the gui g ("{terminal:..." in its code).
    ''' </summary>
    Private Function guiclas(ByVal g As String) As String
        For Each t In mlib.tabL.Values
            For Each sc In t.secL.Values
                For Each b As blockC In sc.blkL
                    If b.code IsNot Nothing AndAlso b.code.StartsWith("{" & g & ":") Then Return b.l.clas
                Next
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Makes the block of x at p1 and moves it to p2; b also ends the undo step and redraws.
    ''' </summary>
    Sub createmoveattach(ByVal x As Xml.XmlElement, ByVal p1 As Point, ByVal p2 As Point, ByVal b As Boolean)
        action.createmoveattach(x, p1, p2)
        If b Then
            action.setmilestone()
            sheet.doUrefresh("added")
        End If
    End Sub

    ''' <summary>
    ''' Last step of runonce2. No caller shows more work for it: the plug-in and block types are
    ''' already read by files.doDlls12 in Init12B.
    ''' </summary>
    Private Sub gettypes()
    End Sub
End Class
