' Shows and sets the program's run mode through a shared toolbar button and a dialog with four
' radio buttons. The button's text comes from curhw.runtype, and clicking it runs the "Mode"
' command. When the dialog loads, it ticks the radio button for the current mode. A change the
' user makes is saved at once: it is stored in settings, copied to curhw.runtype, shown on the
' button, and the dialog closes. init must run before upd, because upd writes to portdrop.
Imports System.IO.Ports
Imports core
Imports vpwidget.globals
Partial Public Class runM
    Implements vpwidget.hform

    Public Shared portdrop As ToolStripButton

    Public Shared Sub init(ByVal mainf As ToolStrip)
        portdrop = New ToolStripButton
        portdrop.ToolTipText = "Choose which mode you want to operate in"
        AddHandler portdrop.Click, AddressOf pclick
        If mainf IsNot Nothing Then
            ' Tints the button when extd.mode is 2.
            If extd.mode = 2 Then
                portdrop.BackColor = Color.LightGoldenrodYellow
            End If
            upd()
            mainf.Items.Add(portdrop)
        End If
    End Sub

    Public Shared Sub pclick(ByVal source As System.Object, ByVal e As EventArgs)
        mm.doCmd("Mode")
    End Sub

    Public Shared Sub upd()
        Dim modarr As String() = New String() {"Device", "RobotSim", "Hybrid", "Simulator"}
        ' The array order must match the runE values, so a runtype of 3 shows "Mode=Simulator"; a
        ' value outside 0 to 3 throws.
        portdrop.Text = "Mode=" & modarr(curhw.runtype)
    End Sub


    Private Sub settings_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' ign stays True while the radio buttons are set from code, so the CheckedChanged handler
        ' does not save and close the dialog during load.
        ign = True
        Select Case curhw.runtype
            Case runE.device
                RadioButton1.Checked = True
            Case runE.RS
                RadioButton2.Checked = True
            Case runE.advanced
                RadioButton3.Checked = True
            Case runE.sim
                RadioButton4.Checked = True
        End Select
        ign = False
    End Sub

    Dim ign As Boolean = False
    Private Sub RadioButton1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButton1.CheckedChanged, RadioButton2.CheckedChanged, RadioButton3.CheckedChanged, RadioButton4.CheckedChanged
        If (ign) Then Exit Sub
        OK_Button_Click(Nothing, Nothing)
    End Sub

    Private Sub save()
        Dim en As runE
        If RadioButton1.Checked Then
            ' If no radio button is checked, en stays 0, which is Device.
            en = 0
        End If
        If RadioButton2.Checked Then
            en = 1
        End If
        If RadioButton3.Checked Then
            en = 2
        End If
        If RadioButton4.Checked Then
            en = 3
        End If
        ' Stored as the integer text, such as "2" for the third option.
        vplib.Globals.setMy("runtype", CStr(CInt(en)))
        curhw.runtype = en
        upd()
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        save()
        close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim booterr As Boolean = True
        Try
            ' RobotSim is ticked with ign set, so the dialog stays open and nothing is saved; only
            ' curhw.runtype changes.
            ign = True
            RadioButton2.Checked = True
            ign = False
            curhw.runtype = runE.RS
            emulatorglob.emu.getBot(curhw.runtype, False, False)
            booterr = False
        Catch ex As Exception
            extd.msg("Sorry, couldn't connect RobotSim because: " & ex.Message & vbCrLf & "Is RobotSim installed and running a simulation?", "Error")
        End Try
        Using frm As New cogmation
            ' The Tag passes True to cogmation when getBot threw, and False when it connected.
            frm.Tag = booterr
            frm.ShowDialog()
        End Using
    End Sub

    Public Event hclose() Implements vpwidget.hform.hclose

    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        ' hclose is raised only after the form has closed.
        RaiseEvent hclose()

    End Sub

    Public Sub load() Implements vpwidget.hform.load
        settings_Load(Nothing, Nothing)
    End Sub

    Public Sub focus() Implements vpwidget.hform.focus

    End Sub
End Class
