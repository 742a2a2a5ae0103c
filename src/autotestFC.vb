' Drives automated regression tests from a form. A tab chooses the test kind, which creates a new
' test object in curtest, and the checked list box is filled with that kind's test names. Running
' walks the checked names and calls curtest.dotest for each, unchecking the ones that pass. Status
' messages raised by the test are shown and collected into a log, which is copied to the
' clipboard. UI tests are recorded by sharing the recorder's command list with a new uiTestC. On
' stop, the sheet's current state is stored as the expected answer and written to a text file
' whose first line holds that answer.
Imports vpwidget
Imports vpwidget.globals

Public Class autotestFC


    ''' <summary>
    ''' Raises newStat, which curt_newStat handles. It is replaced whenever the test tab changes, so
    ''' the log and run flag belong only to the current kind.
    ''' </summary>
    Private WithEvents curtest As test
    ''' <summary>
    ''' The folder of the tests (ui\ recorded sessions, files\ programs): c:\autotest, or the
    ''' folder named by the AUTOTEST_DIR environment variable.
    ''' </summary>
    Public Shared autotestdir As String = If(Environment.GetEnvironmentVariable("AUTOTEST_DIR"), "c:\autotest")

    ''' <summary>
    ''' Stress loop that repeats a fixed rotation of five actions until run is cleared, reporting
    ''' the time each action took.
    ''' </summary>
    Class testCycles : Inherits test
        Dim runmode As Integer
        Public Overrides Function dotest(fn As String) As Boolean
            Do While run
                d.lresult.auto = True

                mm.Focus()

                'start stopwatch
                Dim ss As String
                Dim ds As New Stopwatch
                ds.Start()

                'action
                Select Case runmode
                    Case 0
                        mm.doCmd("Burn")
                    Case 1
                        mm.doCmd("Run")
                    Case 2
                        d.lresult.overview = "+IOStats=" & d.com.getIOStats(True)
                    Case 3
                        mm.doCmd("Stop")

                    Case 4
                        mm.doCmd("Tab")
                End Select

                Threading.Thread.Sleep(500)

                ' Waits for extd.stresult for at most 51 polls of 100 ms, about 5.1 s. With the
                ' two fixed 500 ms pauses, a step that never finishes is reported after roughly
                ' 6.1 s.
                For x = 0 To 50
                    extd.doevent()
                    Threading.Thread.Sleep(100)
                    If extd.stresult Then Exit For
                Next
                Threading.Thread.Sleep(500)


                'generate result
                ss = String.Format("Result for {0}:{1}:{2}", runmode, d.lresult.overview, ds.ElapsedMilliseconds)
                newStatus(ss)
                ' Cycles 0,1,2,3,4,0 and so on, so after Tab (4) the next pass burns again.
                runmode = (runmode + 1) Mod 5

                d.lresult.auto = False
            Loop
            ' Always reports failure, so this item stays checked after a run.
            Return False
        End Function
    End Class

    Class recCmdsC
        Public rec As Boolean
        Public cmds As List(Of String)
        Sub New()
            cmds = New List(Of String)
        End Sub
        Public Sub clear()
            cmds.Clear()
        End Sub
    End Class
    'txt file with a reserved bit for the response
    Class testUI : Inherits test
        ''' <summary>
        ''' Keyed by file name including .txt. It is shared so the form's record and stop handlers
        ''' can reach entries without a testUI instance.
        ''' </summary>
        Public Shared uiTestL As New Dictionary(Of String, uiTestC)
        Shared Public uidir As String = autotestdir & "\ui\"
        Public Sub New()
            ' Each new testUI reloads from disk, dropping entries that were recorded but never
            ' saved.
            uiTestL.Clear()
            Dim di = New IO.DirectoryInfo(uidir)
            For Each fi In di.GetFiles("*.txt")
                Dim utl As New uiTestC
                utl.getf(fi.Name, IO.File.ReadAllLines(fi.FullName))
                uiTestL(fi.Name) = utl
            Next
        End Sub

        Public Overrides Function save(f As String) As Boolean
            ' The first line holds the expected str() result, followed by one command per line,
            ' which getf splits back apart.
            Dim utl = uiTestL(f)
            'save a file
            IO.File.WriteAllText(pcmb(uidir, f), utl.res & vbCrLf & joinc(utl.cmds, vbCrLf))
        End Function
        Public Overrides Function del(f As String) As Boolean
            IO.File.Delete(pcmb(uidir, f))
        End Function
        'playback based on recording.
        Public Overrides Function dotest(f As String) As Boolean
            Dim utl = uiTestL(f)
            'run test. Set result
            Dim ds As New Stopwatch
            ds.Start()
            utl.dotest()
            Dim ss = utl.str()
            ' Passes only on an exact match of the block count, line count and character sum.
            newStatus(String.Format("Did {0} in {1}={2}", utl.name, ds.ElapsedMilliseconds, If(ss = utl.res, "Passed", "Fail")))
            If ss <> utl.res Then
                log.Add("s=" & ss) : log.Add("r=" & utl.res)
                Return False
            End If
            utl = Nothing
            Return True
        End Function
    End Class
    Class uiTestC
        Public name As String
        Public res As String
        Public cmds As List(Of String)
        Public Sub getf(nam As String, ll() As String)
            name = nam
            res = ll(0)
            cmds = New List(Of String)
            cmds.AddRange(ll) : cmds.RemoveAt(0)
        End Sub
        Public Function str() As String
            curTab.autochanged = True
            Dim ff = curTab.autosave(autosavecg)
            Dim ll() As String = Nothing
            ' Sum of the character codes of all lines, with line breaks excluded. For example, one
            ' line "ab" gives 97+98=195. If reading fails, the error is ignored and both line
            ' count and crc report 0.
            Dim crc As Integer
            If ff IsNot Nothing Then
                Try
                    ll = IO.File.ReadAllLines(ff)
                    For Each s In ll
                        For Each c In s
                            crc += asc(c)
                        Next
                    Next
                Catch
                End Try
            End If
            ' For example, 3 blocks and that one line give "3blk 0top 1lin 195crc". The top field
            ' is always 0.
            Return String.Format("{0}blk {1}top {2}lin {3}crc", _blks.Count, 0, If(ll Is Nothing, 0, ll.Length), crc)
        End Function
        'load,run,compare,str
        Public Function dotest() As Boolean
            For Each cmd In cmds
                ' Commands are comma separated, and the first character picks the target. For
                ' mouse lines the second character picks move, up or down, and the fields are x, y
                ' and button, so "md,10,20,b" presses at (10,20). Lines starting with other
                ' characters are skipped.
                Dim ps = cmd.Split(","c)
                Select Case cmd(0)
                    Case "m"c
                        'mouse
                        Dim e = New MouseEventArgs(vali(ps(3)), 0, vali(ps(1)), vali(ps(2)), 0)
                        ' the pointer is put where it was, as Paste and the drag's auto-scroll read it
                        Cursor.Position = sheet.PointToScreen(e.Location)
                        Select Case cmd(1)
                            Case "m"c : sheet.MouseMovee(Nothing, e)
                            Case "u"c : sheet.MouseUpe(Nothing, e)
                            Case "d"c : sheet.MouseDowne(Nothing, e)
                        End Select
                    Case "s"c
                        'sheet
                        sheet.doCmd(ps(1))
                    Case "t"c
                        'tab
                        tabC.doCmd(ps(1))
                    Case "c"c : mm.doCmd(ps(1))
                End Select
            Next
            Return False
        End Function
    End Class

    Private Sub autotestFC_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        testtype_SelectedIndexChanged(Nothing, Nothing)
    End Sub
    Private Sub curt_newStat(s As String) Handles curtest.newStat
        statusT.Text = s : curtest.log.Add(s)
    End Sub
    Private Sub testtype_SelectedIndexChanged(sender As Object, e As EventArgs) Handles testType.SelectedIndexChanged
        ' Tab captions not listed here leave curtest unchanged.
        Select Case testType.SelectedTab.Text
            Case "Files"
                curtest = New testFiles
            Case "UI"
                curtest = New testUI
            Case "Cycle" : curtest = New testCycles
        End Select
        upditems()
    End Sub

    Private Sub upditems()
        testB.Items.Clear()
        If TypeOf curtest Is testUI Then
            For Each kv In testUI.uiTestL.Keys
                testB.Items.Add(kv)
            Next
        ElseIf TypeOf curtest Is testFiles Then
            For Each s In testFiles.fnL
                testB.Items.Add(s)
            Next
        Else
            testB.Items.Add("All")
        End If
        ' The list was just cleared, so nothing is checked and selectAllNone checks every item.
        selectAllNone(Nothing, Nothing)
    End Sub
    Private Sub delete_Click(sender As Object, e As EventArgs) Handles delete.Click
        If testB.SelectedIndex >= 0 Then curtest.del(CStr(testB.SelectedItem)) : testB.Items.RemoveAt(testB.SelectedIndex)
    End Sub
    Private Sub run(sender As Object, e As EventArgs) Handles runB.Click
        'go through each item, do this.
        curtest.run = True : curtest.log.Clear()
        For x = 0 To testB.Items.Count - 1
            ' Lets a StopB click be handled between tests so that run can be cleared.
            Application.DoEvents()
            If Not curtest.run Then Exit For
            If testB.GetItemChecked(x) Then
                ' Passing tests are unchecked and failures stay checked, so pressing run again
                ' repeats only the failures.
                testB.SetItemCheckState(x, If(curtest.dotest(CStr(testB.Items(x))), CheckState.Unchecked, CheckState.Checked))
            End If
        Next
        extd.setclipboardtxt(joinc(curtest.log, vbCrLf))
    End Sub
    Private Sub selectAllNone(sender As Object, e As EventArgs) Handles selectB.Click
        ' Acts as a toggle: it checks all items when none is checked, otherwise it unchecks all,
        ' even if only some were checked.
        Dim v As CheckState = If(testB.CheckedItems.Count = 0, CheckState.Checked, CheckState.Unchecked)
        For x = 0 To testB.Items.Count - 1
            testB.SetItemCheckState(x, v)
        Next
    End Sub
    Private Sub StopB_Click(sender As Object, e As EventArgs) Handles StopB.Click
        curtest.run = False
        extd.setclipboardtxt(joinc(curtest.log, CStr(vbCr)))
    End Sub
    'ui stuff
    Private Sub recordUIB_Click(sender As Object, e As EventArgs) Handles recordUIB.Click
        'set record. Record straight into a uiTestC
        Dim utl = New uiTestC
        utl.name = namet.Text & ".txt"
        ' Shares the recorder's list, so commands recorded from now on land in this test. The next
        ' line clears the list for both.
        utl.cmds = recCmds.cmds
        recCmds.cmds.Clear()
        testUI.uiTestL(utl.name) = utl
        recCmds.rec = True
    End Sub
    Private Sub stopUIB_Click(sender As Object, e As EventArgs) Handles stopUIB.Click
        'stop record. Set the "right" response directly
        Dim utl = testUI.uiTestL(namet.Text & ".txt")
        ' The expected answer is the sheet's state right after recording, so playback must
        ' reproduce it exactly.
        utl.res = utl.str()
        ' The cast needs the UI tab to be the current test kind.
        CType(curtest, testUI).save(utl.name)
        utl = Nothing
        ' A fresh list detaches the saved test from the recorder, so later recordings do not alter
        ' it.
        recCmds.cmds = New List(Of String)
        recCmds.rec = False
        upditems()
    End Sub
    Private Sub viewFB_Click(sender As Object, e As EventArgs) Handles viewFB.Click
        extd.showfile(joind(testFiles.f1, vbCrLf))
        extd.showfile(joind(testFiles.f2, vbCrLf))
    End Sub
    Private Sub sendFB_Click(sender As Object, e As EventArgs) Handles sendFB.Click
        Dim s = fileCmdT.Text
    End Sub
    Private Sub updResponse(sender As Object, e As EventArgs) Handles updateB.Click

    End Sub
End Class
