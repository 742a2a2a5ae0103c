' Runs the main window of a block-programming editor: it builds the toolbar and fonts, sets up
' hardware and code-generator state, restores the last session and hosts dialogs inside the window
' itself. A dialog is never shown as a window of its own: showdialog2 pushes a winSC record onto
' winStack, sd2 moves the dialog's child controls into dialogp over dialogbgnd and disables menus
' and toolbar, and hclosed pops the stack and brings back the previous dialog or the editor.
' showtxt and showblks swap mainedit between the block sheet controls, parked in olt, and the text
' edit tabs. savetabs writes the "autofn" setting as quote-joined file names with +, - and !
' prefixes, which dorunonce parses back at the next start.
Imports vpwidget
Imports System.Text.RegularExpressions
Imports System.IO
Imports vplib
Imports vpe
Public Class main
    Implements mform
    ''' <summary>
    ''' When this is set and closeedit is True, spinner_FormClosing cancels each attempt to close
    ''' the window.
    ''' </summary>
    Public vs As vsrc0
    Public closeedit As Boolean
    ''' <summary>
    ''' Set in BuildForm to the toolbar button whose label is "Pause".
    ''' </summary>
    Public pauseb As ToolStripButton
    Dim viewb As New List(Of ToolStripButton)
    Public hovfont As Font
    ''' <summary>
    ''' Last "samples" value the sample and tutorial menus were built from; buildfilemenu skips the
    ''' rebuild while it is unchanged.
    ''' </summary>
    Dim showfile As String
    ''' <summary>
    ''' Runs the autosave loop; doneclosing aborts it.
    ''' </summary>
    Dim savetimer As New Threading.Thread(AddressOf autosave)
    ''' <summary>
    ''' Controls taken out of mainedit while the text view is shown; showblks puts them back and
    ''' empties the list.
    ''' </summary>
    Dim olt As New List(Of Control)

    Public Sub New()
        InitializeComponent()
        AddHandler Me.Load, AddressOf Form1_Load
    End Sub

    ''' <summary>
    ''' Parks every control of mainedit in olt and puts the edit tabs there instead, filling the
    ''' area; the menu items in txtmodedim and the code menus are disabled and only Blocks stays
    ''' enabled. showblks undoes this and relies on olt holding the parked controls.
    ''' </summary>
    Public Sub showtxt() Implements vpwidget.mform.showtxt
        intxt = True
        ' The controls are copied first because changing Parent removes them from
        ' mainedit.Controls, which must not change during its own loop.
        For Each c As Control In Me.mainedit.Controls
            olt.Add(c)
        Next

        For Each c As Control In olt
            c.Parent = Nothing
        Next


        globals.mm.vs.edittabs.Parent = mainedit
        globals.mm.vs.edittabs.Dock = DockStyle.Fill

        For Each m As ToolStripMenuItem In txtmodedim
            m.Enabled = False
        Next
        CodeToolStripMenuItem.Enabled = False
        BlocksToolStripMenuItem.Enabled = True
        CodeForDebuggingToolStripMenuItem.Enabled = False

    End Sub
    ''' <summary>
    ''' Reverses showtxt: the edit tabs leave mainedit, the parked controls return and olt is
    ''' cleared for the next switch.
    ''' </summary>
    Public Sub showblks() Implements vpwidget.mform.showblks
        CodeToolStripMenuItem.Enabled = True
        CodeForDebuggingToolStripMenuItem.Enabled = True
        BlocksToolStripMenuItem.Enabled = False


        intxt = False
        ' The edit tabs are detached first so that only the parked block controls end up in
        ' mainedit.
        globals.mm.vs.edittabs.Parent = Nothing

        For Each c As Control In olt
            c.Parent = mainedit
        Next

        olt.Clear()
        For Each m As ToolStripMenuItem In txtmodedim
            m.Enabled = True
        Next
        ' the code's text box took the keyboard focus with it: the menus take no key that goes there
        unfocusTxt()
    End Sub
    ''' <summary>
    ''' Closes the dialog that sd2 last displayed; sd2 attached hclosed to that dialog's hclose
    ''' event.
    ''' </summary>
    Private Sub closeb_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles closeb.Click
        myc2.close()
    End Sub
    ''' <summary>
    ''' True while the text view is shown; the mouse wheel handler ignores the wheel then, and
    ''' FormClosing clears it.
    ''' </summary>
    Public intxt As Boolean = False
    ''' <summary>
    ''' One entry per open in-window dialog: the dialog, its accept and cancel buttons as read when
    ''' it was pushed, and in cl its child controls while a newer dialog covers them.
    ''' </summary>
    Public Class winSC
        Public cl As New List(Of Control)
        Public cc As hform
        Public acb As IButtonControl
        Public cab As IButtonControl
    End Class
    ''' <summary>
    ''' Dialog now displayed in dialogp.
    ''' </summary>
    Dim myc2 As hform
    ''' <summary>
    ''' Top entry of winStack.
    ''' </summary>
    Dim curwcl As winSC
    Public winStack As New List(Of winSC)
    ''' <summary>
    ''' When a dialog is already showing, its controls (all but the title label) are parked in the
    ''' current entry before a new entry is pushed; curwcl still points at the old entry until the
    ''' push, so this order matters. Example: a dialog opened from Preferences leaves two entries,
    ''' with Preferences' controls stored in the first.
    ''' </summary>
    Public Sub showdialog2(ByVal cc As hform) Implements vpwidget.mform.showdialog2
        If dialogbgnd.Visible Then
            Dim c3 As New List(Of Control)
            For Each c As Control In dialogp.Controls
                If c IsNot titleL Then
                    c3.Add(c)
                End If
            Next
            For Each c As Control In c3
                c.Parent = Nothing
                curwcl.cl.Add(c)
            Next
        End If


        curwcl = New winSC
        winStack.Add(curwcl)
        Dim f As Form = DirectCast(cc, Form)

        curwcl.cc = cc
        curwcl.acb = f.AcceptButton
        curwcl.cab = f.CancelButton
        f = Nothing

        sd2(cc, False)
    End Sub
    ''' <summary>
    ''' False holds back drawing of the window, True lets it draw again and refreshes it; callers
    ''' bracket layout changes with the pair so the window repaints once. Under mono it does
    ''' nothing.
    ''' </summary>
    Private Sub render(ByVal f As Boolean)
        If vpwidget.globals.extd.mono Then
            Return
        End If
        SendMessage(Me.Handle, 11, If(f, 1, 0), 0)
        If f Then
            Me.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Lays out the dialog panel and its title bar for cc. With doload False, which is a first
    ''' show, it also moves cc's child controls into dialogp, calls cc.load, disables the main menus
    ''' and toolbar and attaches hclosed. With doload True only the layout is redone, for an earlier
    ''' dialog whose controls hclosed has already put back.
    ''' </summary>
    Private Sub sd2(ByVal cc As hform, ByVal doload As Boolean)
        render(False)

        Me.mainedit.SuspendLayout()
        ' Reset for the new dialog; hclosed sets it to 1 once the last dialog has closed.
        vpwidget.globals.extd.stresult = 0
        myc2 = cc

        Dim c As Control = cc
        ' The window grows so that the dialog fits with a margin: a 400x300 dialog needs at least
        ' 495x455, and Math.Max keeps any side that is already large enough.
        Dim csize As New Size(c.Width + 95, c.Height + 155)
        If Me.Width < csize.Width Or Me.Height < csize.Height Then
            Me.Width = Math.Max(Me.Width, csize.Width)
            Me.Height = Math.Max(Me.Height, csize.Height)
        End If


        With dialogbgnd
            .Size = New Size(mainedit.Width, mainedit.Height)
            .BackgroundImage = drw.gfxBgnd
        End With
        With dialogp
            ' The panel is 25 pixels shorter than the dialog, leaving room for the 20-pixel title
            ' bar placed just above it.
            .Size = New Size(c.Width, c.Height - 25)
            .BorderStyle = BorderStyle.FixedSingle
        End With
        With titleL
            ' The title leaves room at its right end for the close button, which is then set to
            ' its right edge and height.
            .Size = New Size(c.Width - closeb.Width, 20)
            .Location = dialogp.Location
            .Top -= 20
            .Text = c.Text
            .BorderStyle = BorderStyle.FixedSingle
            .Font = New Font(dialogp.Font.Name, Me.Font.Size + 1, FontStyle.Regular)
            .BackColor = Color.LightBlue
            closeb.Location = New Point(.Right, .Top)
            closeb.Height = .Height
        End With

        ' A restored dialog already has the main UI disabled and hclosed attached from its first
        ' show, so only the layout and redraw are needed.
        If doload Then
            render(True)
            Me.mainedit.ResumeLayout()
            Return
        End If

        ' Copied first because reparenting each control changes c.Controls during the loop.
        Dim c3 As New List(Of Control)
        For Each cc2 As Control In c.Controls
            c3.Add(cc2)
        Next
        For Each c4 As Control In c3
            c4.Parent = dialogp
        Next
        ' An error in the dialog's load is swallowed so that the dialog is still shown.
        Try
            cc.load()
        Catch ex As Exception

        End Try
        Me.liblink.Visible = False

        Me.mainToolStrip.Enabled = False
        Me.appLogo.Enabled = False

        Me.MenuStrip1.Enabled = False
        Me.mainedit.Visible = False
        Me.dialogbgnd.Visible = True
        Me.dialogp.BringToFront()
        render(True)

        cc.focus()
        Me.mainedit.ResumeLayout()

        ' Attached once, on the first show only, because the doload path returns before this line.
        AddHandler cc.hclose, AddressOf hclosed
    End Sub
    ''' <summary>
    ''' Removes the current dialog's controls (all but the title). With more than one entry on
    ''' winStack, the top entry is dropped and the one below is shown again: panel resized, its
    ''' parked controls put back, sd2 called with doload True. Otherwise the stack is emptied and
    ''' the editor, menus and toolbar come back.
    ''' </summary>
    Public Sub hclosed()
        Dim c3 As New List(Of Control)
        render(False)

        For Each c As Control In dialogp.Controls
            If c IsNot titleL Then
                c3.Add(c)
            End If
        Next

        For Each c As Control In c3
            c.Parent = Nothing
        Next

        ' Example: with two entries, index 0 is restored and index 1 removed.
        If winStack.Count > 1 Then
            Dim wc As winSC = winStack(winStack.Count - 2)
            winStack.RemoveAt(winStack.Count - 1)
            dialogp.Size = New Size(CType(wc.cc, Control).Width, CType(wc.cc, Control).Height - 25)
            For Each c As Control In wc.cl
                c.Parent = dialogp
            Next
            sd2(wc.cc, True)
            render(True)
            Return
        End If
        winStack.Clear()
        vpwidget.globals.extd.stresult = 1
        ' A refresh of the sheet follows each return to the editor, so changes the dialog made are
        ' drawn.
        globals.sheet.doUrefresh("form closed")
        Me.dialogbgnd.Visible = False
        inmsg = False

        Me.mainedit.Visible = True
        Me.MenuStrip1.Enabled = True
        Me.mainToolStrip.Enabled = True
        Me.appLogo.Enabled = True
        ' the dialog's controls took the keyboard focus with them: the window's own keys
        ' (Ctrl+Z, Ctrl+C, ...) work again once the focus is back in the window
        unfocusTxt()

        render(True)
    End Sub

    ''' <summary>
    ''' Builds "hardware:mode", e.g. hardware DemoBoard in control mode on port COM3 gives
    ''' "DemoBoard:Control:COM3"; a run type outside the four cases leaves nothing after the colon.
    ''' </summary>
    Public Function geth() As String
        Dim runtp As String = ""

        Select Case globals.curhw.runtype
            Case runE.emulate
                runtp = "Emulation"
            Case runE.simulate
                runtp = "Simulation"
            Case runE.control
                runtp = "Control:" & vpwidget.globals.d.portd.name
            Case runE.direct
                runtp = vpwidget.globals.d.portd.name
        End Select
        Return String.Format("{0}:{1}", globals.curhw.name, runtp)
    End Function
    Sub settitle(ByVal t As String) Implements vpwidget.mform.settitle
        Me.Text = t
    End Sub
    ''' <summary>
    ''' The hardware menu items follow hidemenu; the sample menus are rebuilt only if the hardware's
    ''' samples list changed.
    ''' </summary>
    Public Sub sethw()
        Dim ena As Boolean = Not vpwidget.globals.d.hidemenu

        LoadToEEPROMToolStripMenuItem.Enabled = ena
        ResetHardwareToolStripMenuItem.Enabled = ena
        PauseConnectionToolStripMenuItem.Enabled = ena

        buildfilemenu()
    End Sub

    ''' <summary>
    ''' Status shown before the last pause; updstatui puts it back when "-" is asked for.
    ''' </summary>
    Dim oldstat As String = "Stopped"
    Private Delegate Sub updstatd(ByVal s As String)
    ''' <summary>
    ''' Saves the current text only on the first "Paused", so repeated pauses keep the real previous
    ''' status. Example: "Running", then "Paused" saves "Running", a second "Paused" keeps it, and
    ''' "-" shows "Running" again.
    ''' </summary>
    Public Sub updstatui(ByVal s As String)
        If s = "Paused" And statusL.Text <> "Paused" Then
            oldstat = statusL.Text
        End If
        If s = "-" Then s = oldstat
        statusL.Text = s
    End Sub
    ''' <summary>
    ''' Can be called from other threads: BeginInvoke queues the change on the window's thread.
    ''' Nothing happens unless idem is set.
    ''' </summary>
    Public Sub updstat(ByVal s As String)
        If vpwidget.globals.extd.idem = False Then
            Return
        End If
        BeginInvoke(New updstatd(AddressOf updstatui), New Object() {s})
    End Sub

#Region "grfctrls"
    ''' <summary>
    ''' While True, scrollbar value changes do not call sheet.doscroll, so code that sets the bars
    ''' does not start a scroll of its own.
    ''' </summary>
    Public changescroll As Boolean
    ''' <summary>
    ''' Each dropped file is loaded with its own folder as the directory; the sheet is refreshed
    ''' once, after all of them.
    ''' </summary>
    Private Sub main_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop


        Dim FileList As String() = e.Data.GetData(DataFormats.FileDrop)

        For Each f As String In FileList
            files.load12b(True, False, f, System.IO.Path.GetDirectoryName(f), False, False, False)
        Next
        globals.sheet.doUrefresh("dropped")

    End Sub

    ''' <summary>
    ''' Only file drops are accepted; for anything else the effect stays at none.
    ''' </summary>
    Private Sub main_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub
    ''' <summary>
    ''' Stops the autosave thread before clearing "autofn", since its loop rewrites that setting;
    ''' with autofn empty, the next start does not offer to restore the session. Errors are reported
    ''' and the close still goes on.
    ''' </summary>
    Public Sub doneclosing()
        Try
            savetimer.Abort()

            Tracer("close1")
            globals.close12(Me)
            emulatorglob.emu.stopc(True)
            vplib.Globals.setETC("autofn", "", False)
            Tracer("close2")


            Tracer("close3")
        Catch ex As Exception
            extd.errmsg(ex, "Error during close")
        End Try
        Tracer("close4")
    End Sub
    ''' <summary>
    ''' Closing is cancelled while vs is set and closeedit is True. Otherwise, if no tab has unsaved
    ''' changes or closeal is set, the close finishes through doneclosing; if there are changes,
    ''' this close is cancelled and tabC.closeall takes over.
    ''' </summary>
    Private Sub spinner_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Tracer("closeA")
        globals.mm.intxt = False
        If vs IsNot Nothing Then
            If closeedit Then
                e.Cancel = True
                Return
            End If
        End If
        Tracer("closeB")
        tabC.closeal = False
        Dim ch As Boolean
        For Each tbc As tabC In globals.tabL
            If tbc.ischanged Then
                ch = True
            End If
        Next

        If tabC.closeal Or Not ch Then
            Tracer("closeC")
            doneclosing()
        Else
            Tracer("closeD")
            tabC.closeall()
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Left of libx (220 pixels, set in BuildForm) the wheel scrolls the library bar, elsewhere the
    ''' sheet vertically, or horizontally with Shift held. A standard notch of 120 gives 120 \ 10 =
    ''' 12 units, subtracted so that rolling forward moves up; inrange gets the bounds Minimum and
    ''' Maximum - LargeChange.
    ''' </summary>
    Private Sub blocks_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If intxt Then
            Return
        End If
        If e.X < globals.libx Then
            Dim s As ScrollBar = libScroll
            ' The library bar moves only when its content is larger than one page.
            If s.LargeChange < s.Maximum Then
                s.Value = inrange(s.Value - e.Delta \ 10, s.Minimum, s.Maximum - s.LargeChange)
            End If
        Else
            Dim s As ScrollBar
            If My.Computer.Keyboard.ShiftKeyDown Then
                s = scrollH
            Else
                s = scrollV
            End If
            ' Errors from setting the value are swallowed; the sheet still scrolls to the bars'
            ' current values.
            Try
                If s.Enabled Then
                    s.Value = inrange(s.Value - e.Delta \ 10, s.Minimum, s.Maximum - s.LargeChange)
                End If
            Catch

            End Try
            globals.sheet.doscroll()
        End If
    End Sub
    ''' <summary>
    ''' dokey sees every command key first; when it handles one, the result is dpassd, which starts
    ''' True and which dokey can change by reference. Otherwise the form's normal key handling runs.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, _
     ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim dpassd As Boolean = True

        If dokey(dpassd, Me, msg, keyData) Then
            Return dpassd
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)

    End Function
    ''' <summary>
    ''' Shared by the library bar and both sheet bars.
    ''' </summary>
    Private Sub libScroll_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles scrollV.ValueChanged, scrollH.ValueChanged, libScroll.ValueChanged
        If changescroll Then
            Return
        End If
        globals.sheet.doscroll()

    End Sub
#End Region

    ''' <summary>
    ''' Centers the sheet on the block, adds a param for it to the paused list that is drawn, then
    ''' redraws.
    ''' </summary>
    Sub pause(ByVal b As blockC)
        globals.sheet.center(b)


        drw.drawPausedParams.Add(New param(b))

        globals.sheet.dorefresh("pause")
    End Sub
    ''' <summary>
    ''' Sets the globals that point at this window and its sheet, sizes the sheet with 22-pixel
    ''' margins in mainedit and puts scrollH under it, starting 7 pixels past the library width. The
    ''' toolbar is built from "label-tooltip" pairs separated by ";"; each button's Click goes to
    ''' doCmd, which uses the button's Text as the command because no Tag is set.
    ''' </summary>
    Private Sub BuildForm()
        Dim bsize As New Size(60, 30)
        Dim bfont2 As Font = Me.Font
        vplib.Globals.md = sheet
        mm = Me

        globals.libx = 220

        sheet.Top = 4


        sheet.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
        sheet.Width = mainedit.Width - sheet.Left - 22

        sheet.Height = (mainedit.Height - sheet.Top) - 22

        Dim ww As Integer = scrollH.Right
        scrollH.Left = sheet.Left + globals.libx + 7
        scrollH.Width = sheet.Right - scrollH.Left
        scrollH.Top = sheet.Bottom + 1


        ' The dialog background is wrapped in a NonflickerPanel except under mono.
        If Not vpwidget.globals.extd.mono Then
            dialogbgnd = New NonflickerPanel(Me.dialogbgnd)
        End If

        hovfont = StatusStrip1.Font

        Dim tsi As ToolStripButton

        Dim buttonl As String = "Run-Compile, load and run program;" & _
            "Pause-Pause/Resume;" & _
            "Stop-Load an empty program;" & _
            "Disconnect-Ready device for removal;" & _
            "Burn-Burn program to device but don't run;" & _
            "Control-Control device;" & _
            "Save-Save program to disk/cloud"
        Dim buttons As String() = buttonl.Split(";")


        Dim c As Control

        mainedit.Controls.Add(sheet)
        ' under mono the wheel goes to the sheet under the mouse and not on to the window
        AddHandler sheet.MouseWheel, AddressOf blocks_MouseWheel


        vpwidget.globals.extd.mtitle = String.Format("{0} v{1}.{2}.{3}", My.Application.Info.ProductName, My.Application.Info.Version.Major, My.Application.Info.Version.Minor, My.Application.Info.Version.Build)
        Me.Text = vpwidget.globals.extd.mtitle

        Dim i As Integer = 0
        For Each b As String In buttons
            tsi = New ToolStripButton
            ' The first group is greedy, so the split is at the last hyphen: "Run-Compile, load
            ' and run program" gives label "Run" and that tooltip; a label may hold a hyphen, a
            ' tooltip may not.
            Dim m3 As Match = Regex.Match(b, "(.+)-(.+)")
            b = m3.Groups(1).Value
            If b = "Pause" Then
                pauseb = tsi
            End If

            tsi.BackColor = Color.LightYellow

            tsi.Text = b
            tsi.ToolTipText = m3.Groups(2).Value
            ' Name holds the button's position, 0 for Run up to 6 for Save.
            tsi.Name = i.ToString

            AddHandler tsi.Click, AddressOf doCmd

            i += 1
            mainToolStrip.Items.Add(tsi)
        Next

        For Each m As ToolStripMenuItem In MenuStrip1.Items
            extd.domenui(m, New Font("Lucida Grande", 10))
        Next
        extd.addparallaxhelp(HelpToolStripMenuItem)

        makefonts("")


    End Sub

    ''' <summary>
    ''' With d empty each font uses its listed family; a non-empty d, as passed from the Font menu,
    ''' makes every font that family at the same sizes and styles. The heights are cached; bfonth2
    ''' is half with integer division, so height 15 gives 7. On an error the fonts made before it
    ''' are kept.
    ''' </summary>
    Public Shared Sub makefonts(ByVal d As String)
        Try
            bfont = newfont(d, "arial", 10)
            bfonts = newfont(d, "arial", 8)
            bcfont = newfont(d, "parallax2", 10)
            bifont = newfont(d, "times", 11, FontStyle.Italic)
            bbifont = newfont(d, "times", 11, FontStyle.Bold Or FontStyle.Italic)
            biufont = newfont(d, "times", 11, FontStyle.Italic Or FontStyle.Underline)
            bufont = newfont(d, "times", 11, FontStyle.Underline)
            bbfont = newfont(d, "arial", 11, FontStyle.Bold)
            bcfonth = bcfont.Height
            headerf = New Font("Comic Sans MS", 9.75, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
            bfonth = bfont.Height
            bfonth2 = bfont.Height \ 2
        Catch ex As Exception
            Console.Out.Write("couldn't create Globals:" & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Any non-empty d wins over both f and the mac choice; on mac a fixed family replaces f. If
    ''' the font cannot be made, the system default font is returned instead.
    ''' </summary>
    Public Shared Function newfont(ByVal d As String, ByVal f As String, ByVal s As Integer, Optional ByVal st As FontStyle = FontStyle.Regular) As Font
        Try
            If d > "" Then
                Return New Font(d, s, st)
            End If
            If vpwidget.globals.extd.mac Then
                Return New Font("Silom", s, st)
            End If
            Return New Font(f, s, st)
        Catch ex As Exception
            Console.Out.Write("couldn't create font:" & f)
            Return System.Drawing.SystemFonts.DefaultFont
        End Try
    End Function
    ''' <summary>
    ''' Startup order: DLLs, platforms, the default hardware, code generators, the saved hardware,
    ''' port, run type, then the port and run managers. m records each finished step, so an error
    ''' message tells how far startup got; a port that cannot be set up is reported on its own and
    ''' startup goes on.
    ''' </summary>
    Private Sub Init12B()
        Dim m As String = ""
        Try

            files.doDlls12()
            m = "did dlls. "

            customL.str = getstr("custom")
            ulevel = 10


            hardwarec.createPlatform2Device()
            m += "created platforms. "




            ' defaulthw stays the DemoBoard entry even after curhw is replaced by the saved
            ' hardware; spinner_enter rereads both.
            curhw = hardwarec.gethw("DemoBoard")
            defaulthw = curhw

            autosavecg = New codeGenC(True)
            switchcg = New codeGenC(True)
            UIcodeGen = New codeGenC(False)
            m += "created codegen. "

            curhw = hardwarec.gethw(getstr("hwfile"))
            m = m & "got hw=" & curhw.name & " . "
            liblink.Text = curhw.platform
            Try
                vpwidget.globals.d.portd = vpwidget.portd.findcfg(getstr("port"))
            Catch ex As Exception
                extd.errmsg(ex, "Could not configure port:" & getstr("port"))
            End Try
            m = m & "port=" & vpwidget.globals.d.portd.name


            globals.curhw.runtype = vpwidget.globals.vali(getstr("runtype"))
            m = m & ". runtype=" & globals.curhw.runtype

            ' Both managers get the toolbar, which BuildForm has filled by now.
            PortManager.init(mainToolStrip)
            m += ". inited botdata. "
            runM.init(mainToolStrip)
            m += "inited runm. "

        Catch ex As Exception
            Tracer(m)
            extd.errmsg(ex, "Problem starting application: " & m)
        End Try


    End Sub

    ''' <summary>
    ''' Ensures runOnce is queued on the first activation only.
    ''' </summary>
    Dim first As Boolean = True

    ''' <summary>
    ''' BeginInvoke runs runOnce after this activation has finished. Each activation also rereads
    ''' the hardware definitions if their files changed and lets the current tab check for outside
    ''' changes.
    ''' </summary>
    Private Sub spinner_enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If first Then
            first = False
            BeginInvoke(New MethodInvoker(AddressOf runOnce))
        End If
        If curhw.filesChanged Then
            defaulthw.read()
            curhw.read()
        End If
        If curTab IsNot Nothing Then
            globals.curTab.checkchanged()
        End If
    End Sub
    Private Sub doafterwelcome()
        buildfilemenu()

    End Sub

    Dim lastsession As String
    ''' <summary>
    ''' Parses lastsession: entries are separated by double quotes, and each may start with "+"
    ''' (current tab), "-" (named) and "!" (changed), in that order, as savetabs writes them. Named
    ''' unchanged tabs load their own file; every other tab loads its autosave copy from the temp
    ''' folder, named "12bauto_" plus the safe file name. A missing file is skipped, and an error in
    ''' one entry does not stop the others.
    ''' </summary>
    Private Sub dorunonce(ByVal v As DialogResult)
        If v = Windows.Forms.DialogResult.Yes Then
            Dim first As tabC = Nothing
            Dim fn As String = lastsession
            For Each f As String In fn.Split(""""c)
                Try
                    Dim newtab As Boolean
                    Dim nodlg As Boolean
                    Dim noprop As Boolean
                    If f.StartsWith("+") Then
                        f = f.Substring(1)
                        newtab = True
                    End If

                    If f.StartsWith("-") Then
                        f = f.Substring(1)
                        nodlg = True
                    End If
                    If f.StartsWith("!") Then
                        f = f.Substring(1)
                        noprop = True
                    End If

                    Dim fl As String = vplib.Globals.GetSafeFileName(f)
                    Dim dir As String = Path.GetDirectoryName(f)
                    ' Example: "-a.12b" (named, unchanged) loads a.12b itself; "-!a.12b" or "b"
                    ' loads the temp copy.
                    If Not (nodlg And Not noprop) Then
                        fl = pcmb(Path.GetTempPath, "12bauto_" & fl)
                    Else
                        fl = f
                    End If

                    If Not File.Exists(fl) Then Continue For
                    ' A tab without a saved name is loaded relative to the user folder.
                    If Not nodlg Then dir = vpwidget.globals.extd.userdir

                    files.load12b(True, True, fl, dir, False, False, False)
                    ' The tab marked "+" is switched to after all entries are loaded.
                    If newtab Then
                        first = curTab
                        newtab = False
                    End If
                    If nodlg Then
                        curTab.setFile(f, dir)

                        nodlg = False
                    Else
                        ' A tab from an autosave copy without a saved name gets "New", so a save
                        ' goes to Save As.
                        curTab.setFile("New", vpwidget.globals.extd.dir)
                    End If
                    If noprop Then
                        noprop = False
                        ' A changed tab stays marked changed, so that closing still asks about it.
                        curTab.ischanged = True
                    End If
                Catch ex As Exception

                End Try
            Next
            If first IsNot Nothing Then
                tabC.switchto(first)
            End If
            globals.sheet.doUrefresh("tabs loaded")
            ' No welcome dialog after a restored session.
            runonce2(False)
        Else
            runonce2(True)
        End If
    End Sub

    ''' <summary>
    ''' b True shows the welcome dialog unless the "nosplash2" flag is set. If evalOrRegistered is
    ''' False, the flag is cleared and the application window is closed. The generator and extra
    ''' objects are then stored in extd.obj under "gen" and "extra", the port is updated and the
    ''' sheet takes the focus.
    ''' </summary>
    Private Sub runonce2(ByVal b As Boolean)
        Dim m As String = ""
        If b AndAlso Not vplib.Globals.getflag("nosplash2") Then
            Using w As New Welcome()
                showdialog2(w)
            End Using
        End If
        doafterwelcome()

        If Not Register.evalOrRegistered Then
            vplib.Globals.setflag("nosplash2", False)

            vplib.Globals.mf.Close()

        End If
        DirectCast(extd.obj, Dictionary(Of String, Object))("gen") = New generator
        DirectCast(extd.obj, Dictionary(Of String, Object))("extra") = New extra

        PortManager.updateport()
        globals.sheet.Focus()
        gettypes()
    End Sub
    Private Sub runOnce()
        mediadir = pcmb(extd.userdir, "media")
        ' the wizards (vector, sprite) save their drawings there
        IO.Directory.CreateDirectory(mediadir)
        tabC.createNewTab()
        sheet.doResiz(Nothing, Nothing)
        Tracer("runonce:" & globals.curhw.name)
        Dim fn As String = vplib.Globals.getETC("autofn")
        ' Kept for dorunonce: the autosave goes on while the question waits and rewrites autofn.
        lastsession = fn
        ' A file given at start is loaded without asking or a welcome; a saved session leads to a
        ' question whose answer comes to dorunonce; otherwise the welcome dialog is shown.
        If globals.gfn IsNot Nothing Then
            loadgfn()
            doafterwelcome()
            runonce2(False)
        ElseIf fn > "" Then
            MessageBox2.Show("Open file from last session?", "Restore session?", MessageBoxButtons.YesNo, AddressOf dorunonce)
        Else
            runonce2(True)
        End If
    End Sub

    ''' <summary>
    ''' The current tab is autosaved unless it has a name and no change since its last autosave; the
    ''' tab list is written to "autofn" each time.
    ''' </summary>
    Private Sub doautosave()
        If Not (globals.curTab.named And Not globals.curTab.autochanged) Then
            globals.curTab.autosave(autosavecg)
        End If
        savetabs(False)
    End Sub
    ''' <summary>
    ''' Saves every 10 seconds while the application runs; errors are swallowed so the loop keeps
    ''' going.
    ''' </summary>
    Private Sub autosave()
        While vpwidget.globals.extd.running
            Try
                Threading.Thread.Sleep(10000)

                doautosave()
            Catch
            End Try
        End While
    End Sub

    ''' <summary>
    ''' Writes each tab as prefixes "+", "-", "!" and then its file, the order dorunonce strips them
    ''' in, joined with double quotes. Example: the current tab, named and changed, at c:\x\a.12b is
    ''' stored as +-!c:\x\a.12b. With onlysv True only named, unchanged tabs are written.
    ''' </summary>
    Private Sub savetabs(ByVal onlysv As Boolean)
        Dim fl As New List(Of String)
        For Each tbc As tabC In tabL
            If onlysv Then
                If tbc.named And Not tbc.ischanged Then
                    fl.Add(If(tbc Is curTab, "+", "") + If(tbc.named, "-", "") + If(tbc.ischanged, "!", "") + tbc.file)
                End If
            Else
                fl.Add(If(tbc Is curTab, "+", "") + If(tbc.named, "-", "") + If(tbc.ischanged, "!", "") + tbc.file)
            End If
        Next
        vplib.Globals.setETC("autofn", vpwidget.joinc(fl, """"), False)
    End Sub
    Sub doReportBug()

        Using c As New reportbug
            showdialog2(c)
        End Using
    End Sub

    ''' <summary>
    ''' The save dialog offers the current file only when the tab is named. Only a .12b result
    ''' becomes the tab's file and a recent entry; other extensions leave both unchanged.
    ''' </summary>
    Sub doSaveAs()
        Dim f As String = savefile(If(globals.curTab.named, curTab.file, ""), "12B Files(*.12b)|*.12b|Image(*.png)|*.png|Spin Files(*.spin)|*.spin|xml Files(*.xml)|*.xml|Zip Archive(*.zip)|*.zip|Single Executable(*.exe)|*.exe|All Files(*.*)|*.*", False)
        If f = "" Then Return
        codeGenC.save12b(f, vpwidget.globals.extd.dir)
        If Path.GetExtension(f) = ".12b" Then
            curTab.setFile(f, vpwidget.globals.extd.dir)
            extd.addrecent(f)
        End If
    End Sub

    ''' <summary>
    ''' The device connection is dropped before the file dialog opens; a cancelled dialog returns
    ''' with nothing loaded.
    ''' </summary>
    Public Sub doopen(Optional ByVal fs As String = "")
        vpwidget.globals.extd.disconnectProp()
        Dim f As String = getFile("12B Files(*.12b)|*.12b|Spin Files(*.spin)|*.spin|All Files(*.*)|*.*", False)
        If f = "" Then Return

        files.load12b(True, True, f, Path.GetDirectoryName(f), False, False, True)
        extd.addrecent(f)
    End Sub
    ''' <summary>
    ''' Only a tab with a saved name can be reloaded from disk.
    ''' </summary>
    Sub dorevert()
        If Not globals.curTab.named Then
            Return
        End If
        files.load12b(True, True, globals.curTab.file, globals.curTab.dir, True, False, True)
    End Sub

    ''' <summary>
    ''' A tab without a name goes through Save As; otherwise it is written in place, setFile is
    ''' called again on the same path and the file moves up the recent list.
    ''' </summary>
    Sub dosave()
        If Not curTab.named Then
            doSaveAs()
        Else
            codeGenC.save12b(curTab.file, curTab.dir)
            curTab.setFile(curTab.file, curTab.dir)
            extd.addrecent(globals.curTab.file)
        End If

        globals.sheet.dorefresh("saveas", True)
    End Sub

    Sub dorestart()
        tabC.closeall()
    End Sub
    ''' <summary>
    ''' Returns Nothing when there is no gr. The bitmap is 6 pixels larger than gr with a three-line
    ''' frame: WhiteSmoke outermost, then LightGray, then Black. Example: a 100x50 view gives a
    ''' 106x56 image with the black line drawn at (2,2), 101 by 51.
    ''' </summary>
    Function getViewImg() As Bitmap
        If gr Is Nothing Then
            Return Nothing
        End If
        Dim w As Integer = gr.Width
        Dim h As Integer = gr.Height


        Dim bi As New Bitmap(w + 6, h + 6)
        Dim g As Graphics = Graphics.FromImage(bi)

        With gr
            .DrawToBitmap(bi, New Rectangle(.Left + 3, .Top + 3, .Width, .Height))
        End With


        g.DrawRectangle(Pens.WhiteSmoke, 0, 0, w + 5, h + 5)
        g.DrawRectangle(Pens.LightGray, 1, 1, w + 3, h + 3)
        g.DrawRectangle(Pens.Black, 2, 2, w + 1, h + 1)

        Return bi
    End Function
    ''' <summary>
    ''' Under mono the standard preview dialog is used, otherwise the one with printer selection;
    ''' errors are reported.
    ''' </summary>
    Sub doPrint()

        Try
            Dim pd As New Printing.PrintDocument
            AddHandler pd.PrintPage, AddressOf pd_PrintPage
            If extd.mono Then
                Using ppd As New PrintPreviewDialog
                    ppd.Document = pd
                    ppd.ShowDialog(Me)
                End Using
            Else
                Using ppd As New MyPrintPreviewDialogWithPrinterSelect()
                    ppd.Document = pd
                    ppd.ShowDialog(Me)
                End Using
            End If
        Catch ex As Exception
            extd.errmsg(ex, "Problem printing")
        End Try
    End Sub
    ''' <summary>
    ''' The code image is printed at its own size if it fits inside the margins both ways, otherwise
    ''' scaled to fit keeping its shape. Example: 2000x1000 into 650x900 margins: 2 &gt; 0.72, so it
    ''' is 650 wide and 650 * 1000 \ 2000 = 325 high.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Console.Out.Write("pa")
        Dim ih As Integer
        Dim iw As Integer
        Dim img As Image = files.getCodeImg(1, Nothing)

        Dim marg As Rectangle = ev.MarginBounds

        If img.Width < marg.Width And img.Height < marg.Height Then
            ev.Graphics.DrawImage(img, marg.Left, marg.Top)
        Else
            If img.Width / img.Height > marg.Width / marg.Height Then
                iw = marg.Width
                ih = (iw * img.Height) \ img.Width
            Else
                ih = marg.Height
                iw = (ih * img.Width) \ img.Height
            End If
            ev.Graphics.DrawImage(img, marg.Left, marg.Top, iw, ih)
        End If


        Console.Out.Write("pb")
    End Sub
    ''' <summary>
    ''' Same as doCmd, for callers that need this other name.
    ''' </summary>
    Function doCmd4(ByVal sender As Object, ByVal e As EventArgs) As Boolean
        Return doCmd(sender, e)
    End Function
    ''' <summary>
    ''' The sender is tried as Control, MenuItem, ToolStripMenuItem and ToolStripButton in turn; a
    ''' Tag wins over the Text. "&amp;" is removed so that a mnemonic label such as "&amp;Save"
    ''' gives "Save" before the command string goes on to doCmd's string form.
    ''' </summary>
    Function doCmd(ByVal sender As Object, ByVal e As EventArgs) As Boolean
        Dim cmd As String
        Dim tsc As Control = TryCast(sender, Control)
        If tsc IsNot Nothing Then
            cmd = If(tsc.Tag IsNot Nothing, CStr(tsc.Tag), tsc.Text)
        Else

            Dim tsm1 As MenuItem = TryCast(sender, MenuItem)
            If tsm1 IsNot Nothing Then
                cmd = If(tsm1.Tag IsNot Nothing, CStr(tsm1.Tag), tsm1.Text)
            Else
                Dim tsm2 As ToolStripMenuItem = TryCast(sender, ToolStripMenuItem)
                If tsm2 IsNot Nothing Then
                    cmd = If(tsm2.Tag IsNot Nothing, CStr(tsm2.Tag), tsm2.Text)
                Else
                    Dim tsb As ToolStripButton = TryCast(sender, ToolStripButton)

                    cmd = If(tsb.Tag IsNot Nothing, CStr(tsb.Tag), tsb.Text)
                End If
            End If
        End If
        Return doCmd(cmd.Replace("&", ""))

    End Function
    ''' <summary>
    ''' Direct mode is run as control mode; other run types stay as they are. incmd is cleared
    ''' before the run starts.
    ''' </summary>
    Function startdbg() As Boolean
        Dim rt As runE = If(curhw.runtype = runE.direct, runE.control, curhw.runtype)
        incmd = False
        Return srv.dorun("Run", rt)
    End Function
    Public Delegate Sub updhered(ByVal h As Integer)

    ''' <summary>
    ''' h is a block number: the matching block is centered and becomes the only entry of the paused
    ''' list. For h &gt; 0 the status shows "Paused" if the block was found, or "-" (the status
    ''' saved before the pause) if not.
    ''' </summary>
    Sub updhereu(ByVal h As Integer)
        Dim b As param = sheet.findblock(h.ToString)
        globals.sheet.center(b)

        drw.drawPausedParams.Clear()

        drw.drawPausedParams.Add(b)
        If h > 0 Then
            updstat(If(b IsNot Nothing, "Paused", "-"))

        End If

        globals.sheet.dorefresh("a")

    End Sub

    ''' <summary>
    ''' Called from other threads; the update is queued on the window's thread.
    ''' </summary>
    Sub updhere(ByVal h As Integer)
        BeginInvoke(New updhered(AddressOf updhereu), New Object() {h})
    End Sub
    Public incmd As Boolean
    Private findv As findC
    ''' <summary>
    ''' Creates the library element named c in the document and places it through createmoveattach,
    ''' aiming at the middle of the visible sheet.
    ''' </summary>
    Private Sub insert(ByVal c As String)

        Dim ee As Xml.XmlElement = mlib.find(c)(True, dom, True, False)
        Dim i As New Point(100, 100)
        createmoveattach(ee, i, New Point(sheet.Width \ 2 - sheet.X, sheet.Height \ 2 - sheet.Y), True)
    End Sub
    Private Sub tbd()
        extd.msg("Sorry, not implemented yet", "Error")
    End Sub
    Public Sub poke(ByVal item As String, ByVal valu As String) Implements mform.poke
        srv.poke(item, valu)

    End Sub
    Public Function request(ByVal item As String) As String Implements mform.request
        Return srv.request(item)
    End Function

    ''' <summary>
    ''' 2000 opens the port chooser with a message and returns 1; 100 starts a tutorial. Any other
    ''' value, and 100 too, returns 0, the default of an Integer function without Return.
    ''' </summary>
    Public Function dothis(ByVal x As Integer) As Integer Implements vpwidget.mform.dothis
        If x = 2000 Then
            PortManager.showports("Device not found, select a good port and try again")
            Return 1
        End If
        If x = 100 Then
            tutorials.dotutorial()
        End If

    End Function

    Public Function setv(ByVal varp As Integer, ByVal v As Double) As Boolean Implements vpwidget.mform.setv

    End Function

    ''' <summary>
    ''' A click on the window itself takes the focus away from the text box.
    ''' </summary>
    Private Sub main_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        unfocusTxt()
    End Sub
    Dim showf As String
    ''' <summary>
    ''' Menu items that showtxt disables and showblks enables again.
    ''' </summary>
    Dim txtmodedim As New List(Of ToolStripMenuItem)

    ''' <summary>
    ''' Rebuilds the Samples and Tutorials menus from the hardware's comma-separated folder lists
    ''' under docsdir, only when the "samples" value differs from showfile. Samples get one submenu
    ''' per folder; tutorials are merged into one menu. Errors are shown as a message.
    ''' </summary>
    Private Sub buildfilemenu()
        If curhw.vars("samples") = showfile Then
            Return
        End If
        showfile = curhw.vars("samples")
        Try

            Dim sa() As String = curhw.vars("samples").Split(",")

            adddirs(SampleStripMenuItem2, pcmb(vpwidget.extd.docsdir, "samples"), sa, "s", False)
            Dim ta() As String = curhw.getvar("tutorials").Split(",")
            adddirs(TutorialStripMenuItem, pcmb(vpwidget.extd.docsdir, "tutorials"), ta, "t", True)
        Catch ex As Exception
            extd.msg(ex.Message, "Error")
        End Try

    End Sub

    ''' <summary>
    ''' Clears the menu and adds each folder in turn; an error stops the remaining folders.
    ''' </summary>
    Sub adddirs(ByVal m As ToolStripMenuItem, ByVal p As String, ByVal dirs As String(), ByVal mode As String, ByVal merge As Boolean)

        m.DropDownItems.Clear()
        Try
            For Each d As String In dirs
                adddir(m, pcmb(p, d), mode, merge, d)
            Next

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' A missing folder or one without .12b files adds nothing. Without merge, the files go into a
    ''' submenu named after the folder. Each item's Tag is the mode letter plus the full path, which
    ''' loadsample splits again. The check comes after adding, so at most 41 files are listed per
    ''' folder.
    ''' </summary>
    Private Sub adddir(ByVal m As ToolStripMenuItem, ByVal dir As String, ByVal mode As String, ByVal merge As Boolean, ByVal drf As String)

        Dim tsi As ToolStripMenuItem
        Try
            Dim di As New DirectoryInfo(dir)
            Dim fl As IO.FileInfo() = di.GetFiles("*.12b")
            If fl.Length = 0 Then
                Return
            End If
            If Not merge Then
                tsi = New ToolStripMenuItem(drf)
                m.DropDownItems.Add(tsi)
                m = tsi
            End If
            Dim cn As Integer

            For Each f As IO.FileInfo In fl
                tsi = New ToolStripMenuItem(f.Name)
                tsi.Tag = mode & f.FullName
                m.DropDownItems.Add(tsi)
                AddHandler tsi.Click, AddressOf loadsample
                cn += 1
                If cn > 40 Then
                    Return
                End If
            Next

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' The Tag's first character picks the action: "t" opens a tutorial, "s" loads a sample and
    ''' clears named, so that a save goes to Save As instead of overwriting the sample.
    ''' </summary>
    Private Sub loadsample(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tgs As String = CType(DirectCast(sender, ToolStripMenuItem).Tag, String)

        Dim fn As String = tgs.Substring(1)
        Select Case tgs(0)
            Case "t"c
                tutorials.dof(fn)
            Case "s"c
                files.load12b(False, True, fn, System.IO.Path.GetDirectoryName(fn), False, False, True)
                curTab.named = False
        End Select
    End Sub

    Private Sub RecentFilesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FileToolStripMenuItem.Click
        RecentFilesToolStripMenuItem.DropDownItems.Clear()

        For Each s As String In vpwidget.globals.split(CStr(extd.getmy("recent")), ":*/")
            If s.Trim() = "" Then
                Continue For
            End If
            Dim tm As New ToolStripMenuItem(s, Nothing, AddressOf recentClicked)

            RecentFilesToolStripMenuItem.DropDownItems.Add(tm)
        Next
    End Sub

    ''' <summary>
    ''' The menu text is the full path, so it is loaded with its own folder as the directory.
    ''' </summary>
    Private Sub recentClicked(sender As Object, e As EventArgs)
        Dim f As String = DirectCast(sender, ToolStripMenuItem).Text
        files.load12b(True, True, f, System.IO.Path.GetDirectoryName(f), False, False, True)
    End Sub
    ''' <summary>
    ''' With Shift held the preferences2 dialog opens instead of preferences.
    ''' </summary>
    Private Sub PreferencesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PreferencesToolStripMenuItem.Click
        If My.Computer.Keyboard.ShiftKeyDown Then
            Using p As New preferences2
                showdialog2(p)
            End Using
        Else
            Using p As New preferences
                showdialog2(p)
            End Using
        End If

    End Sub

    Private Sub RunToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RunToolStripMenuItem.Click

    End Sub


    ''' <summary>
    ''' Explains the status text in a message; any text not in the list is shown as it is.
    ''' </summary>
    Private Sub statusL_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles statusL.LinkClicked
        Dim s As String
        Select Case statusL.Text
            Case "Running"
                s = "Program is running on device and under 12Blocks control"
            Case "Simulating"
                s = "Program is being simulated with RoboSim"
            Case "Emulating"
                s = "Program is being emulated within 12Blocks"
            Case "Debugging"
                s = "Program is running on device in Debug mode"
            Case "Stopped"
                s = "Program is stopped"
            Case "Controlling"
                s = "Device is being controlled by an emulated program"
            Case Else
                s = statusL.Text
        End Select
        MessageBox2.Show("Current Status:" & s)

    End Sub

    ''' <summary>
    ''' Only the chosen font's family is used; makefonts keeps its own sizes and styles, so the size
    ''' and style picked in the dialog are ignored.
    ''' </summary>
    Private Sub FontToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FontToolStripMenuItem.Click
        Dim fd As New FontDialog

        If fd.ShowDialog() <> DialogResult.OK Then Return


        makefonts(fd.Font.Name)
        sheet.doUrefresh("font")
    End Sub
End Class
