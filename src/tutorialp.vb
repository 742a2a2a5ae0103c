' Runs a step-by-step tutorial panel over the sheet from tutor. nexts shows each instruction from
' tutor.ls and repaints the step's block image. The Show me and Do it buttons replay the step's
' tAction through doshow, and Timer1 polls getprob to advance once the user has built the step.
' cur is shared by all of these: 0 means not started or finished, otherwise the step being worked
' is cur-1.
Imports System.Threading

Public Class tutorialp
    Public cur As Integer = 0
    Public indemo As Boolean
    Private Function nexts() As Boolean
        ' Reaching the end of tutor.ls, or the Nothing entry that parseblocks appends, marks the
        ' file completed, resets cur to 0 so the timer stops checking, and disables the buttons.
        Dim s As String = If(Me.cur < tutor.ls.Count, tutor.ls(cur), Nothing)
        If (s Is Nothing) Then
            tutorials.savexml(tutor.file, "completed")
            Me.msg.Text = "Congratulations- you've finished this exercise"
            cur = 0
            blockp.Refresh()
            reas.Text = "Click Run to run your program"
            Me.Label2.Visible = False
            disen(False)
            Return False
        End If
        Me.msg.Text = s
        cur += 1
        blockp.Refresh()
        Return True
    End Function
    Private Function disen(ByVal b As Boolean) As Boolean
        Dim x As Boolean = showme.Enabled
        Me.showme.Enabled = b
        Me.doB.Enabled = b
        Me.Label1.Select()
        ' Returns True if showme was already disabled, which both click handlers treat as an
        ' action still running; selecting Label1 takes focus off the buttons.
        Return Not x
    End Function
    Private Sub blockp_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles blockp.Paint
        If cur <= 0 Or cur > tutor.show.Count Then Return
        Dim aa As Image = tutor.show(Me.cur - 1).img
        e.Graphics.DrawImage(aa, 0, 0)
    End Sub
    Public Sub New()
        Me.InitializeComponent()

        ' The designer's blockp is swapped for a double-buffered mimg at the same place and size;
        ' assigning the Handles-bound field moves blockp_Paint onto the new panel.
        Dim fa As Panel = New mimg
        fa.Location = blockp.Location
        fa.Size = blockp.Size
        Me.Controls.Remove(blockp)
        blockp = fa
        Me.Controls.Add(fa)

        Me.parb = Nothing
        nexts()
    End Sub
    Private parb As blockC
    Private Sub showme_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles showme.Click
        If disen(False) Then Return
        doshow(False)
        disen(True)
    End Sub

    Private Sub doB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles doB.Click
        If disen(False) Then Return
        Dim done As Boolean = doshow(True)
        ' indemo keeps Timer1_Tick from checking while the step advances; the buttons come back
        ' only if another step exists, or if nothing was attached and the step stays.
        indemo = True
        If (Not done OrElse nexts()) Then disen(True)
        indemo = False
    End Sub

    ''' <summary>
    ''' r True attaches the step's block and leaves it selected; r False shows it for half a second,
    ''' then undoes it. Returns False with the sheet unchanged when no block of the parent's family
    ''' is present.
    ''' </summary>
    Private Function doshow(ByVal r As Boolean) As Boolean
        indemo = True
        Dim ta As tAction = tutor.show(cur - 1)
        Dim child As blockC = Nothing
        Dim mcc As blockC = mlib.findtab(ta.addb)
        ' The animation starts at the block's library position, shifted down by the library's
        ' scroll offset.
        Dim cloc As Point = mcc.loc
        cloc.Y += sheet.libScrollY

        Dim np As Point
        If (ta.newattachb IsNot Nothing) Then
            For Each c As blockC In New blksrev
                If (c.issamefamily(ta.newattachb)) Then child = c : Exit For
            Next
            If (child Is Nothing) Then indemo = False : Return False
            ' The drop point sits just inside the found block: a block at (100,40) gives (105,60).
            np = New Point(child.bx + 5, child.by + 20)
        Else
            np = ta.endpos
        End If
        action.attachblock(ta.addb, child, ta.newAttachP, cloc, np)
        sheet.doUrefresh("animate")

        If (r) Then
            sheet.selclear()
            sheet.sel(ta.addb)
        ElseIf (Not r) Then
            Thread.Sleep(500)
            action.undo(True)
        End If
        indemo = False
        ta = Nothing
        sheet.doUrefresh("animate start")
        Return True
    End Function

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' An empty problem string means the current step is met, so the tutorial advances.
        If (indemo Or cur = 0) Then Return
        Dim pr As String = getprob()
        If (pr > "") Then
            reas.Text = pr
            Return
        End If
        nexts()
    End Sub
    Private Function getprob() As String
        If (_blks.Count = 0) Then Return "You need to drag the right block from the library to the worksheet"
        Try
            ' The block checked is the first selected one, or else the sheet's last selected block
            ' if it is still on the sheet.
            Dim lastb As blockC = If(selected.Count = 0, If(sheet.lastsel IsNot Nothing AndAlso _blks.Contains(sheet.lastsel), sheet.lastsel, Nothing), selected(0))
            If (lastb Is Nothing) Then Return "Please select the last block you added by clicking on it"
            Dim ta As tAction = tutor.show(cur - 1)
            ' Checks run from family and block code through parent and slot to parameters, and the
            ' first mismatch gives the message shown in reas.
            If Not lastb.issamefamily(ta.addb) Then Return "You need to drag the right block from the library"
            If lastb.code <> ta.addb.code Then Return "You need to change the block type by using the right click menu"
            If ta.newattachb IsNot Nothing Then
                Dim ttP As Integer = lastb.attachedwhere()

                If (lastb.prevB Is Nothing) Then Return "You need to attach the block to the right place"
                If lastb.prevB.code <> ta.newattachb.code Or ttP <> ta.newAttachP Then Return "You need to attach the block to the right place"
            End If
            Dim debug1 As String = ""
            Dim debug2 As String = ""
            If lastb.getParamsAsStr() <> ta.addb.getParamsAsStr() Then Return "You need to set the parameter of the block by clicking the yellow area"

            ta = Nothing
        Catch : End Try
        Return ""
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Removing the panel from the sheet and stopping the timer ends the tutorial without
        ' marking it complete.
        sheet.Controls.Remove(Me)
        Me.Timer1.Stop()
    End Sub

    Private Sub moreB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles moreB.Click
        sheet.Controls.Remove(Me)
        Me.Timer1.Stop()
        vpwidget.Globals.extd.mainform.dothis(100)

    End Sub
    Public Class mimg : Inherits Panel

        Public Sub New()
            MyBase.New()
            Me.SetStyle(ControlStyles.UserPaint, True)
            Me.SetStyle(ControlStyles.DoubleBuffer, True)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        End Sub
    End Class

End Class
