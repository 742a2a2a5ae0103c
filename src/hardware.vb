' Runs the device-choice dialog: each tab is a platform, and the list boxes on it pick a device
' type. loaddevice turns a platform and type into a hardwarec held in mhw, records its name in the
' "hwfile" setting and refreshes the description, the sensor combos and the custom config text.
' The ign flag is raised around code-driven changes to tabs, lists and combos so their change
' handlers return early instead of loading again. OK makes mhw the current device, and closing any
' other way restores the earlier one. The dialog also uploads firmware through two chained
' progress dialogs and rebuilds per-platform help pages.
Imports vplib
Imports vplib.Globals
Imports vpwidget.globals

Public Class hardware : Implements vpwidget.hform
    Public Event hclose() Implements vpwidget.hform.hclose
    ''' <summary>
    ''' mhw is the device being shown and edited; it becomes curhw only when OK is pressed.
    ''' </summary>
    Dim mhw, oldh As hardwarec
    ''' <summary>
    ''' oldrt is curhw's runtype when the form loaded, put back by close unless OK set accepted.
    ''' </summary>
    Dim oldrt As runE, accepted As Boolean
    ''' <summary>
    ''' While set, the tab, list and combo change handlers return at once.
    ''' </summary>
    Dim ign As Boolean
    ''' <summary>
    ''' off and fn are set in updatefw_Click and read later by the loader callbacks.
    ''' </summary>
    Dim off As String
    Dim fn() As String

    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        RaiseEvent hclose()
        If accepted Then Return
        ' Closed without OK (Cancel, Escape, the close box): reading the devices looked at
        ' replaced the compiler, and loading set the current device's mode to Device, so both
        ' are put back, and so is the device named in the settings.
        vplib.Globals.setMy("hwfile", curhw.name)
        curhw.runtype = oldrt
        curhw.switchhw()
    End Sub
    Public Sub load() Implements vpwidget.hform.load
        choosehw_Load(Nothing, Nothing)
    End Sub
    Private Sub cancelB_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        close()
    End Sub
    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' accepted must be set before close() so that close skips restoring the old device.
        accepted = True
        close()
        ' Stores the edited custom text in mhw before mhw becomes the current device.
        saveCfg()
        vplib.Globals.setMy("hwfile", mhw.name)
        ' After switching, the library's device list and the sheet's "lib" view are refreshed for
        ' the new device name.
        curhw = mhw
        curTab._curhw = curhw
        curhw.switchhw()
        mlib.devl(curhw.name)
        sheet.doUrefresh("lib")
    End Sub
    ''' <summary>
    ''' A double-click selects that type and then accepts, just like OK.
    ''' </summary>
    Private Sub dblclick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ard_devL.DoubleClick, pic_devL.DoubleClick, pro_devL.DoubleClick
        updtyp(sender, e)
        OK_Button_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Writes the config text into mhw.custom only when it differs, so unchanged text never calls
    ''' setc.
    ''' </summary>
    Private Sub saveCfg()
        Dim cust = devcfg.Text
        If mhw.custom.str = cust Then Return
        mhw.custom.setc(cust)
    End Sub
    Private Sub dev_tab_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dev_tab.DoubleClick
        dev_tab_SelectedIndexChanged(sender, e)
        OK_Button_Click(Nothing, Nothing)
    End Sub
    Private Sub dev_tab_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dev_tab.SelectedIndexChanged
        If ign Then Return
        ' Edits belong to the device shown now, so they are saved before mhw is replaced.
        saveCfg()
        loaddevice(dev_tab.SelectedTab.Text, "")
    End Sub

    ''' <summary>
    ''' With an empty typ (from a tab change) the type is not in the list, so the first listed type
    ''' is loaded.
    ''' </summary>
    Private Sub loaddevice(ByVal plat As String, ByVal typ As String)
        ign = True
        typ = gettyp(plat, typ)
        mhw = hardwarec.gethw(plat, typ, 0)
        ' The setting changes at once, which is why close restores it when the dialog is not
        ' accepted.
        vplib.Globals.setMy("hwfile", mhw.name)
        manageoption()
        ign = False
    End Sub
    Private Sub msensor(ByVal sender As Object, ByVal e As System.EventArgs) Handles nxt1.SelectedIndexChanged, nxt2.SelectedIndexChanged, nxt3.SelectedIndexChanged, nxt4.SelectedIndexChanged
        If ign Then Return
        ' Each combo in nxtbox writes into the slot given by its Tag, so the tags must be 0 to 3.
        ' The stored comma-joined string is what manageoption splits back into four.
        Dim ss(3) As String
        Dim c As Control
        For Each c In Me.nxtbox.Controls
            If TypeOf c Is ComboBox Then ss(CInt(c.Tag)) = CType(c, ComboBox).Text
        Next
        vplib.Globals.setETC("hw.nxt.sense", vpwidget.globals.joind(ss, ","), False)
    End Sub

    Private Sub updtyp(ByVal sender As Object, ByVal e As System.EventArgs) Handles ard_devL.SelectedIndexChanged, pic_devL.SelectedIndexChanged, pro_devL.SelectedIndexChanged
        If ign Then Return
        saveCfg()
        ' Platform comes from the current device, type from the clicked list's selected item.
        loaddevice(mhw.platform, CType(sender, ListBox).SelectedItem.ToString())
    End Sub
    ''' <summary>
    ''' Fills the list and selects typ. If typ is absent, typ itself becomes the first entry.
    ''' Example: fv = {"A","B"}, typ "" gives IndexOf -1, so typ becomes "A" at index 0. fv must not
    ''' be empty.
    ''' </summary>
    Private Sub updtyp(ByVal typeL_ard As ListBox, ByVal fv() As String, ByRef typ As String)
        typeL_ard.Items.Clear()
        For Each s As String In fv
            typeL_ard.Items.Add(s)
        Next
        Dim i As Integer = Array.IndexOf(fv, typ)
        If i = -1 Then
            typ = fv(0)
            i = 0
        End If
        typeL_ard.SelectedIndex = i
        ' Clears ign, which gettyp raised so that setting SelectedIndex above would not re-enter
        ' updtyp.
        ign = False
    End Sub
    ''' <summary>
    ''' Which list is filled depends on the selected tab's text, not on pl, so the tab for pl must
    ''' already be selected. When the platform has a single device, that device is returned and no
    ''' list is touched.
    ''' </summary>
    Private Function gettyp(ByVal pl As String, ByVal typ As String) As String
        Dim fv() As String = hardwarec.getdevices(pl)
        Me.Button3.Visible = False
        If fv.Length > 1 Then
            ign = True
            Select Case dev_tab.SelectedTab.Text
                Case "Arduino"
                    updtyp(ard_devL, fv, typ)
                Case "Propeller"
                    updtyp(pro_devL, fv, typ)
                    ' The firmware button is shown only for one named type on this tab.
                    Me.Button3.Visible = Typ = "TBot"
                Case "PICAXE"
                    updtyp(pic_devL, fv, typ)
            End Select
        Else
            typ = fv(0)
        End If
        Return typ
    End Function
    ''' <summary>
    ''' Sensor combos are rebuilt only when the stored setting splits into exactly four fields. Each
    ''' combo selects the entry equal to the field at its Tag, or the first entry when none matches.
    ''' Example: "Touch,None,None,Light" makes the combo tagged 3 show "Light".
    ''' </summary>
    Private Sub manageoption()
        desc.Text = mhw("description")
        Dim i As Integer = 0
        Dim di As String = getETC("hw.nxt.sense")
        Dim l() As String = vpwidget.globals.split(di, ",")
        If l.Length = 4 Then
            ign = True 'otherwise selectedIndexHanged is triggered for each control and messes up the set of values
            For Each c As Control In nxtbox.Controls
                If TypeOf (c) Is ComboBox Then
                    Dim j As Integer = 0
                    ' i is reset per combo so an earlier combo's match is not reused.
                    i = 0
                    Dim cb As ComboBox = CType(c, ComboBox)
                    cb.Items.Clear()
                    Dim l1() As String = vpwidget.globals.split("None,Touch,Ultrasound,Red Light,Green Light,Blue Light,Light,Color,Hitechnic Red Light,Hitechnic Green Light,Hitechnic Blue Light,Hitechnic Color,Hitechnic X Acceleration,Hitechnic Y Accleration,Hitechnic Z Acceleration,Hitechnic Compass,Hitechnic Gyro", ",")
                    For Each s As String In l1
                        cb.Items.Add(s)
                        If s = l(cb.Tag) Then i = j
                        j += 1
                    Next
                    cb.SelectedIndex = i
                End If
            Next
            ign = False
        End If

        devcfg.Text = mhw.custom.str
        pinb.Visible = True
    End Sub
    
    ''' <summary>
    ''' Snapshots curhw and its runtype, then selects the tab of its platform (tab 0 if the platform
    ''' is not listed). ign is set while doing so, so the tab handler does not load a device before
    ''' loaddevice does.
    ''' </summary>
    Private Sub choosehw_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.mhw = curhw
        oldrt = curhw.runtype
        ign = True
        Dim i As Integer = Array.IndexOf(hardwarec.getplatforms, mhw.platform)
        dev_tab.SelectedIndex = If(i > -1, i, 0)
        ign = False
        loaddevice(mhw.platform, mhw.typ)
    End Sub
    
    Private Sub webll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles webll.LinkClicked
        extd.openDOS(mhw.getvar("website"))
    End Sub

    Private Sub helpll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles helpll.LinkClicked
        extd.openDOS(pcmb(extd.appdir, "help", "_blocks.html"))
    End Sub

    Private Sub devicell_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles devicell.LinkClicked
        extd.opennotepad(mhw.devicexml)
    End Sub

    Private Sub importll_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles importll.LinkClicked
        extd.showfile(joinC(mlib.log, vbCrLf))
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        extd.openDOS("http://hardware.example/customhw.php")
    End Sub
    Private Sub updatefw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Builds the path of the loader image under the application's hardware folder; the device
        ' folder must hold exactly one .hex file.
        off = pcmb(pcmb(pcmb(extd.appdir, "hardware"), "spin"), "avrloader_v1_0.binary")
        fn = System.IO.Directory.GetFiles(mhw.fulldir, "*.hex")
        If fn.Length <> 1 Then
            extd.msg("Please place exactly one *.hex firmware into:" & mhw.fulldir, "Error")
            Return
        End If
        ' MyBase.Close does not run this class's close, so no restore and no hclose happen here.
        MyBase.Close()
        linkG.disconnect()
        ' The loader runs first; its completion callback starts the firmware upload only when the
        ' result is 1.
        vpwidget.ProgressD.Run(md, "Loading firwmare loader", 10000, AddressOf loadfwl, mm.geth, AddressOf loadedfwl)
    End Sub
    Private Function loadfwl() As Boolean
        ' The loader image is loaded as a prop run through linkG.
        mhw.runtype = vpwidget.runE.prop
        d.fn = off
        Return linkG.loadprop
    End Function
    Private Sub loadedfwl(ByRef res As Integer)
        If res = 1 Then 'propeller loaded, now run normal path
            vpwidget.ProgressD.Run(md, "Loading firwmare", 10000, AddressOf loadfw, mm.geth, AddressOf loadedfw)
        End If
    End Sub
    ''' <summary>
    ''' Uploads the single .hex found earlier and keeps the upload message for loadedfw to show.
    ''' </summary>
    Private Function loadfw() As Boolean
        arrayupload.f = fn(0)
        arrayupload.doUp2()
        d.lresult.build = arrayupload.msg
        Return True
    End Function
    Private Sub loadedfw(ByRef res As Integer)
        extd.msg(d.lresult.build, "Firmware Update Status")
    End Sub
    ''' <summary>
    ''' Clears the custom config in memory, in the text box and through hardwarec.clearhw, reloads
    ''' the device, then closes without the restore in close.
    ''' </summary>
    Private Sub defaultL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles defaultL.Click
        mhw.custom.clear()
        Me.devcfg.Text = ""
        hardwarec.clearhw(mhw.name)
        loaddevice(mhw.platform, mhw.typ)
        MyBase.Close()
    End Sub


    ''' <summary>
    ''' Saves first, edits customL.str in a separate dialog, then reloads so the edited text is
    ''' shown.
    ''' </summary>
    Private Sub editall_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        saveCfg()
        Using hw As New hardware_editall
            hw.TextBox1.Text = customL.str
            hw.ShowDialog()
            customL.str = hw.TextBox1.Text
            loaddevice(mhw.platform, mhw.typ)
        End Using
    End Sub

    Private Sub updhelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles updhelp.LinkClicked
        Try
            Dim o As TabControl = dev_tab 'note that the tabs match the hardware -- if that changes, you must change the layout
            Dim c As Integer = o.SelectedIndex
            Dim fn As String = pcmb(extd.appdir, "help", "_blocks.html")
            Dim s() As String = System.IO.File.ReadAllLines(fn)

            'get header:
            Dim h As Integer = 0
            For Each ss As String In s
                If ss.StartsWith("<hr>") Then Exit For
                h += 1
            Next
            ReDim Preserve s(h)
            Dim hdr As String = joind(s, vbCrLf) & vbCrLf

            'for each hardware, list all the blocks
            Dim out As IO.StreamWriter
            Dim ht As String

            Dim tl, hl As New List(Of String)
            Dim hmenu As New List(Of String)
            ' One page per tab, named from the tab text in lower case.
            For i As Integer = 0 To o.TabPages.Count - 1
                ht = o.TabPages(i).Text
                tl.Add(ht)
                hl.Add(String.Format("_blocks_{0}.html", ht.ToLower))
            Next

            For i As Integer = 0 To tl.Count - 1
                ' Selecting the tab fires dev_tab_SelectedIndexChanged, which loads that tab's
                ' device, so the description and website below belong to tab i.
                o.SelectedIndex = i
                hmenu.Add(String.Format("<li><b><a href=""{0}"">{1}</a></b>: {2} (<a href=""{3}"">Website</a>)", hl(i), tl(i), mhw("description"), mhw("website")))
                out = IO.File.CreateText(pcmb(extd.appdir, "help", hl(i)))
                out.Write(hdr)
                out.WriteLine(getmenu(i, tl, hl))
                ' mlib.writehelp writes the block help for that platform after the header and
                ' menu.
                mlib.writehelp(out, tl(i))
                out.Close()
            Next
            ' The index page is rewritten with the same header, a menu with Index in bold, and one
            ' link per device.
            out = IO.File.CreateText(fn)
            out.Write(hdr)
            out.WriteLine(getmenu(-1, tl, hl))
            out.WriteLine("<p>Select a device:<ul>")
            out.WriteLine(joinC(hmenu, vbCrLf))
            out.WriteLine("</ul>")
            out.Close()
            ' Going back to the first tab reloads that tab's device.
            o.SelectedIndex = c
        Catch ex As Exception
            extd.msg("Administrator access required to update help files.  Error:" & ex.Message, "Could not update help file")
        End Try
    End Sub
    ''' <summary>
    ''' Builds the bar of page links, with page i in bold and unlinked, and -1 marking Index.
    ''' Example: i = 1 with names {A,B,C} gives the Index link, then a link to A, a bold B and a
    ''' link to C, joined by " | ".
    ''' </summary>
    Private Function getmenu(ByVal i As Integer, ByVal n As List(Of String), ByVal f As List(Of String)) As String
        Dim l As New List(Of String)
        l.Add(If(i = -1, "<b>Index</b>", "<a href=_blocks.html>Index</a>"))
        For j As Integer = 0 To n.Count - 1
            If j = i Then
                l.add(string.Format( "<b>{0}</b>",n(j)))
            Else
                l.Add(String.Format("<a href=""{0}"">{1}</a>", f(j), n(j)))
            End If
        Next
        Return joinC(l, " | ")
    End Function
    Private Sub Label3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label3.Click

    End Sub

    ''' <summary>
    ''' Nothing happens when focus is requested.
    ''' </summary>
    Public Sub focus() Implements vpwidget.hform.focus
    End Sub
End Class
