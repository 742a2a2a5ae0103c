' Builds a start screen that lists recent files and a grid of hardware presets, each with a
' picture, an Info link and links that create a new program or open one of its samples. Presets
' are read from the "welcome" setting as comma-separated "name:model index" strings and held in
' cfg. upd turns them into controls, and it runs on load and again after addb adds a preset. Each
' recent and sample link carries a clk in its Tag. LinkClicked reads that clk, may switch the
' current hardware, closes the form and then opens or creates a tab.
Imports System.IO
Imports vpwidget
Imports vplib

Public Class Welcome
    Implements vpwidget.hform
    Public Event hclose() Implements vpwidget.hform.hclose
    ''' <summary>
    ''' Preset strings such as "Arduino.TBug:3". The text before the colon becomes the box title,
    ''' and the number matches the model combo index (Device=0, RobotSim=1, Hybrid=2, 12Blocks=3).
    ''' </summary>
    Public cfg As New List(Of String)

    ''' <summary>
    ''' The form is closed first and hclose is raised afterwards, so the host is notified once the
    ''' form is gone.
    ''' </summary>
    Public Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub
    ''' <summary>
    ''' Runs the same setup as the form's Load event.
    ''' </summary>
    Public Sub load() Implements hform.load
        Welcome_Load(Nothing, Nothing)
    End Sub


    Private Sub OkB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkB.Click
        close()
    End Sub

    Private Sub tutorial_LinkClicked(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles guide.LinkClicked, manual.LinkClicked, register.LinkClicked
        ' The tag may be a keyword or a ready URL. Info links pass the hardware's website through
        ' unchanged, because the Select only rewrites "Help" and "Guide".
        Dim url As String = CType(CType(sender, Control).Tag, String)
        Select Case url
            Case "Help"
                url = "file:///" & pcmb(extd.appdir, "help", "_welcome.htm")
            Case "Guide"
                ' weburl is a format string whose {0} receives the file name.
                url = String.Format(extd.weburl, "tutorial.pdf")
        End Select
        extd.openDos(url)
    End Sub
    ''' <summary>
    ''' Payload for each generated link. cfg holds the preset to switch to and is empty for recent
    ''' files. file holds a path or the literal "New" or "More...". dir is the start folder for
    ''' "More...". samp marks a sample file.
    ''' </summary>
    Structure clk
        Dim cfg As String
        Dim file As String
        Dim dir As String
        Dim samp As Boolean
    End Structure
    Public clicked As clk
    Private Sub Welcome_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' An empty setting falls back to six built-in presets.
        Dim str As String = getETC("welcome")
        If str = "" Then
            str = "Arduino.TBug:3,Robot Arm:2,Propeller.Scribbler:0,Propeller.TBot:0,Arduino.Nano:0,Mindstorm:2"
        End If

        cfg.AddRange(str.Split(","))

        platC.Items.Clear()
        platC.Items.AddRange(hardwarec.getplatforms)
        ' Setting the index fires platC_SelectedIndexChanged, which fills the device list.
        platC.SelectedIndex = 0
        model.Items.Clear()
        model.Items.AddRange("Device,RobotSim,Hybrid,12Blocks".Split(","))
        model.SelectedIndex = 0
        ' dontshowB_CheckedChanged writes this flag back whenever the box is toggled.
        dontshowB.Checked = getflag("nosplash2")
        upd()
        GroupBox4.Tag = ""
    End Sub
    Private Sub upd()
        Dim clicked As clk
        ' Holds one box per preset, with slots 0 to 6.
        Dim groups(6) As GroupBox
        ' Next box position. It starts at GroupBox1, which only serves as a size and position
        ' template and is hidden.
        Dim m As Point = GroupBox1.Location
        Dim moder As Control = GroupBox5.Parent
        GroupBox1.Visible = False

        Dim grouper As New List(Of Control)
        ' Boxes are collected first and removed afterwards, because removing them from Controls
        ' while enumerating it would disturb the loop. Only boxes with a non-empty Tag are
        ' removed, which means boxes generated by an earlier upd (tag "a"), so designer boxes
        ' survive.
        For Each c As Control In moder.Controls
            If TypeOf c Is GroupBox And CStr(c.Tag) > "" Then
                grouper.Add(c)
            End If
        Next
        For Each c As Control In grouper
            moder.Controls.Remove(c)
            c.Dispose()
        Next

        Dim oldlinks As New List(Of Control)
        For Each c As Control In recentG.Controls
            oldlinks.Add(c)
        Next
        recentG.Controls.Clear()
        For Each c As Control In oldlinks
            ' LinkLabel13 is kept because its Location anchors the first recent link.
            If c IsNot LinkLabel13 Then c.Dispose()
        Next
        Dim p As Point = LinkLabel13.Location
        Dim i As Integer
        For Each f As String In split(CType(extd.getmy("recent"), String), ":*/")
            If f.Trim = "" Then Continue For
            Dim l As New LinkLabel
            l.LinkBehavior = LinkBehavior.NeverUnderline
            l.AutoEllipsis = True
            l.Location = p
            l.AutoSize = False
            l.Parent = recentG
            l.Width = recentG.Width - l.Left - 2
            ' cfg is left empty so that LinkClicked opens the file without switching hardware.
            ' samp stays False, which makes the file go back onto the recent list.
            clicked.cfg = ""
            clicked.file = f
            clicked.dir = ""
            l.Text = Path.GetFileNameWithoutExtension(f)
            AddHandler l.LinkClicked, AddressOf LinkClicked
            l.Tag = clicked
            p.Offset(0, l.Height - 1)
            i += 1
            ' i reaches 6 after the sixth link, so at most six recent files are shown.
            If i > 5 Then Exit For
        Next


        ' i now indexes the preset boxes.
        i = 0
        Dim d As String()
        Dim rt As runE = curhw.runtype
        For Each str As String In cfg
            d = str.Split(":")
            groups(i) = New GroupBox
            groups(i).Size = GroupBox1.Size
            groups(i).Parent = moder
            groups(i).Location = m
            groups(i).Text = d(0)
            groups(i).Tag = "a"
            Dim pb As New PictureBox
            pb.SizeMode = PictureBoxSizeMode.Zoom
            pb.Size = PictureBox1.Size
            pb.Location = PictureBox1.Location
            Dim hw As hardwarec = hardwarec.gethw(str)
            ' A preset with no matching hardware gets no picture, links or Info label.
            If hw Is Nothing Then Continue For
            pb.ImageLocation = hw.getimg
            pb.Parent = groups(i)


            Dim cnt As Integer = 0
            p = LinkLabel12.Location
            Dim bad As New List(Of String)
            bad.AddRange(hw.getsmp)
            Dim maxhist As Integer = 5

            ' Example: 8 samples are cut to 5 and "More..." is appended, then "New" is prepended,
            ' giving 7 links. With 3 samples the result is "New" plus 3 links.
            If bad.Count > maxhist Then
                bad.RemoveRange(maxhist, bad.Count - maxhist)
                bad.Add("More...")
            End If
            bad.Insert(0, "New")

            For Each f As String In bad
                Dim l As New LinkLabel
                l.AutoEllipsis = True
                l.Location = p
                l.AutoSize = False
                l.Width = groups(i).Width - l.Left - 3
                l.LinkBehavior = LinkBehavior.NeverUnderline
                clicked.cfg = str
                clicked.file = f
                clicked.dir = ""
                clicked.samp = False
                Select Case f
                    Case "New"
                        ' "New" is nudged up and "More..." down to set them apart from the sample
                        ' names.
                        l.Top -= 4
                    Case "More..."
                        l.Top += 4
                        ' "More..." opens a file dialog in the hardware's sample folder.
                        clicked.dir = hw.smpdir
                    Case Else
                        f = Path.GetFileNameWithoutExtension(f)
                        clicked.samp = True
                End Select
                l.Text = f
                l.Tag = clicked
                AddHandler l.LinkClicked, AddressOf LinkClicked
                ' Links are stacked with a two-pixel overlap.
                p.Offset(0, l.Height - 2)
                l.Parent = groups(i)
                cnt += 1
            Next

            'LABELS
            Dim info As New LinkLabel
            ' The Info link sits under the picture, indented 15 pixels.
            p = PictureBox1.Location
            p.X += 15
            p.Y += PictureBox1.Height
            info.Location = p
            info.Text = "Info"
            info.LinkBehavior = LinkBehavior.NeverUnderline
            info.Tag = hw.vars("website")
            AddHandler info.LinkClicked, AddressOf tutorial_LinkClicked
            info.Parent = groups(i)

            i += 1
            ' Boxes fill three columns. When i reaches 3, m returns to GroupBox1's column one row
            ' lower. Example: boxes 1 and 2 sit at x+(w+5) and x+2(w+5), and box 3 sits at x,
            ' y+h+5.
            m.Offset(GroupBox1.Width + 5, 0)
            If i = 3 Then
                m = GroupBox1.Location
                m.Offset(0, GroupBox1.Height + 5)
            End If
        Next
        ' gethw gave each preset's run mode to the shared hardware, and reading a preset's
        ' device.xml switched the device: the current hardware gets its mode and device back.
        curhw.runtype = rt
        curhw.switchhw()

    End Sub

    Private Sub dontshowB_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dontshowB.CheckedChanged
        setflag("nosplash2", dontshowB.Checked)
    End Sub

#Region "pic"

    Private Sub LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Dim cl As clk = CType(CType(sender, LinkLabel).Tag, clk)
        Dim file As String = cl.file
        Dim wasnew As Boolean
        ' Preset links switch the shared hardware before loading. wasnew records that this switch
        ' happened.
        If cl.cfg > "" Then
            curhw = hardwarec.gethw(cl.cfg)
            curhw.switchhw()
            wasnew = True
        End If
        Select Case file
            Case "New"
                close()
                tabC.createNewTab()
                sheet.doUrefresh("new tab")
            Case Else
                If file = "More..." Then
                    file = getFile(cl.dir, "", "12B Files(*.12b)|*.12b|Spin Files(*.spin)|*.spin|All Files(*.*)|*.*", False)
                    ' A cancelled dialog returns an empty path, and the form stays open because
                    ' close has not run yet.
                    If file = "" Then Return
                End If
                close()
                load12b(Not wasnew, True, file, Path.GetDirectoryName(file), False, False, True)
                ' Samples open as unnamed tabs and are kept off the recent list.
                If cl.samp Then
                    curTab.named = False
                Else
                    extd.addrecent(file)
                End If
        End Select
        ' The tab records whichever hardware is current, switched or unchanged.
        curTab._curhw = curhw
    End Sub
    Private Sub newb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        close()
        tabC.createNewTab()
        ' Hardware is built from the selected platform, device and model index, recorded on the
        ' new tab and then applied.
        curhw = hardwarec.gethw(platC.Text, typeL.Text, model.SelectedIndex)
        curTab._curhw = curhw
        curhw.switchhw()
    End Sub
#End Region

    Private Sub addb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addb.Click
        ' Requires at least six presets, or RemoveAt throws. Dropping the sixth and inserting at
        ' the front keeps the count steady. Example: choosing Arduino, Nano and Hybrid inserts
        ' "Arduino.Nano:2" and drops the entry at index 5, which is "Mindstorm:2" with the
        ' defaults.
        cfg.RemoveAt(5)
        cfg.Insert(0, String.Format("{0}.{1}:{2}", platC.Text, typeL.Text, model.SelectedIndex))
        ' The list is saved before the rebuild, so the new preset shows on the next start.
        setETC("welcome", joinc(cfg, ","), False)
        upd()
    End Sub

    Private Sub platC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles platC.SelectedIndexChanged
        typeL.Items.Clear()
        ' Repopulates the devices for the chosen platform and selects the first one.
        typeL.Items.AddRange(hardwarec.getdevices(platC.Items(platC.SelectedIndex).ToString))
        typeL.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Required by hform and does nothing here.
    ''' </summary>
    Public Sub focus() Implements vpwidget.hform.focus

    End Sub
End Class
