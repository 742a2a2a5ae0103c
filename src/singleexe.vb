''' <summary>
''' Runs a loaded program as a standalone window, implementing vpwidget.mform so shared code can
''' open dialogs from it, set its title and pass poke and request values through to globals.srv.
''' Loading sets up the generator and extras, fonts, DLLs, the Propeller demo board and the
''' automatic port. It then either lays globals.gfn onto a sheet sized from the background block and
''' runs it, or, when uploadf is set, runs once in a small uploader window that a timer tick closes.
''' Command keys go first to globals.dokey, and closing hands the form to globals.close12.
''' </summary>
Public Class singleexe : Implements vpwidget.mform
    Sub showdialog2(ByVal cc As vpwidget.hform) Implements vpwidget.mform.showdialog2
        ' The hform is cast to Form and shown modally, with this window as its owner.
        CType(cc, Form).ShowDialog(Me)
    End Sub
    Sub settitle(ByVal t As String) Implements vpwidget.mform.settitle
        Me.Text = t
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub singleexe_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated

    End Sub

    Private Sub singleexe_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Deactivate

    End Sub

    Private Sub singleexe_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This is the counterpart of the globals.load12 call made during Load.
        globals.close12(Me)
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim dk As Boolean = True
        ' When dokey returns True, dk is returned as the handled flag and the base class never
        ' sees the key; dk starts as True.
        Dim k As Boolean = globals.dokey(dk, Me, msg, keyData)
        If k Then Return dk
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function
    Public Function manageport(ByVal s As String) As String()
        globals.mm.doCmd("Port Manager")
        Return Nothing
    End Function

    Private Sub singleexe_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ql names the current loading stage and is added to the Catch message, so a failure
        ' reports how far loading got.
        Dim ql As String = "load"
        Try
            vpwidget.Globals.extd.obj("gen") = New vplib.generator()
            vpwidget.Globals.extd.obj("extra") = New vplib.extra()

            main.makefonts("")
            files.doDlls12()

            hardwarec.createPlatform2Device()
            globals.curhw = hardwarec.gethw("Propeller.DemoBoard")
            vpwidget.Globals.extd.switchdevice("Propeller", "Default")
            vpwidget.Globals.d.portd = vpwidget.portd.findcfg("-2_Auto")
            globals.load12(Me)
            globals._blks = New List(Of blockC)()
            globals.pifo = New programInfo
            globals.selected = New List(Of blockC)
            ql = "attach"

            If (uploadf = "") Then
                globals.sheet.Top = 50
                globals.sheet.Dock = DockStyle.Fill
                ql = "set sheet"
                Controls.Add(globals.sheet)
                ql = "init bot"
                vplib.PortManager.init(Nothing, Nothing)

                'init exttype
                ql = "init type"
                files.loadxml(globals.gfn)
                ql = "loaded"
                Dim bb As List(Of blockC) = gettop()
                Dim bkgr As blockC = Nothing
                ' The loop keeps the last top-level block that has a cgui, so with several such
                ' blocks the later one becomes the background.
                For Each b As blockC In bb
                    If (b.cgui IsNot Nothing) Then bkgr = b
                Next
                If (bkgr Is Nothing) Then Throw New Exception("Couldn't find background block")
                With bkgr
                    ' Moving the sheet by the negative of the background's position puts the
                    ' background's top-left corner at the sheet origin.
                    sheet.X = -.bx
                    sheet.Y = -.by
                    ' Form size minus sheet size is the border and title space: a 300x250 form
                    ' around a 280x200 sheet gives 20x50, and size values of 640 and 480 then make
                    ' the form 660x530.
                    Dim wbt As Integer = Me.Width - sheet.Width
                    Dim wbth As Integer = Me.Height - sheet.Height
                    Me.Size = New Size(wbt + vpwidget.Globals.vali2(.paramNamed("size").value, 0), wbth + vpwidget.Globals.vali2(.paramNamed("size").value, 1))
                    drw.drawr.Size = sheet.Size

                    For Each b As blockC In .nB
                        Call .addkidtoBackground(b)
                    Next
                End With
                ql = "sheet"
                vplib.Globals.md = sheet
                curTab = New tabC
                curTab.name = ""
                UIcodeGen = New codeGenC(False)
                mm = New main()
                mms = Me
                globals.sheet.doResiz(Nothing, Nothing)

                sheet.dorefresh("open", False)

                globals.srv.dorun("Run", 0)
            Else
                WindowState = FormWindowState.Normal
                Me.Width = 200
                Me.Height = 50
                globals.srv.dorun("Run", 0)
                Text = "Image Uploader"
                Timer1.Start()
            End If
        Catch ex As Exception
            vpwidget.Globals.extd.errmsg(ex, "Problem loading single exe during:" + ql, "")
        End Try
    End Sub

    ''' <summary>
    ''' The image uploader's window closes once its upload (run before the timer starts) is done.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer1.Tick
        ' Stopping the timer first keeps a later tick from calling Close again while the form is
        ' closing.
        Timer1.Stop()
        Me.Close()
    End Sub

    Public Function dothis(ByVal x As Integer) As Integer Implements vpwidget.mform.dothis
        If (x = 2000) Then Return 0
    End Function

    Public Sub poke(ByVal item As String, ByVal valu As String) Implements vpwidget.mform.poke
        globals.srv.poke(item, valu)
    End Sub

    Public Function request(ByVal item As String) As String Implements vpwidget.mform.request
        Return globals.srv.request(item)
    End Function

    Public Function setv(ByVal varp As Integer, ByVal v As Double) As Boolean Implements vpwidget.mform.setv
    End Function
    ' The player shows only the program's sheet: there is no text view to switch to.
    Public Sub showtxt() Implements vpwidget.mform.showtxt
    End Sub
    Public Sub showblks() Implements vpwidget.mform.showblks
        globals.sheet.dorefresh("showblks", False)
    End Sub
End Class
