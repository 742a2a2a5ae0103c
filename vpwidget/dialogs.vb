Imports System.Threading

Namespace vpwidget
    ''' <summary>
    ''' Runs work in the background while a progress dialog shows in the main window. When the
    ''' work is done (or the time is up) the dialog closes and the finish callback gets 1 if the
    ''' work returned True, else 0.
    ''' </summary>
    Public Class ProgressD
        Inherits Form
        Implements hform

        Public Delegate Function actionD() As Boolean
        Public Delegate Sub finishD(ByRef res As Integer)

        Private Shared cur As ProgressD
        Private lbl As New Label
        Private hl As New Label
        Private bar As New ProgressBar

        Public Event hclose() Implements hform.hclose

        Public Sub New()
            Me.Size = New Size(360, 150)
            hl.SetBounds(10, 10, 330, 20)
            lbl.SetBounds(10, 35, 330, 20)
            bar.SetBounds(10, 65, 330, 20)
            Controls.Add(hl)
            Controls.Add(lbl)
            Controls.Add(bar)
        End Sub

        ''' <summary>
        ''' Runs act in the background with the dialog titled title (h under it); after at most
        ''' timeout ms, calls fin on owner's thread.
        ''' </summary>
        Public Shared Sub run(ByVal owner As Control, ByVal title As String, ByVal timeout As Integer, ByVal act As actionD, ByVal h As String, ByVal fin As finishD)
            If extd.mainform Is Nothing OrElse owner Is Nothing OrElse Not owner.IsHandleCreated Then
                ' No window to show it in: the work runs here.
                Dim r As Integer = 0
                Try
                    r = If(act(), 1, 0)
                Catch ex As Exception
                    extd.errmsg(ex, "Problem: " & title)
                End Try
                If fin IsNot Nothing Then fin(r)
                Return
            End If
            Dim p As New ProgressD
            p.Text = title
            p.hl.Text = h
            cur = p
            Dim res As Integer = 0
            Dim err As Exception = Nothing
            Dim th As New Thread(Sub()
                                     Try
                                         res = If(act(), 1, 0)
                                     Catch ex As Exception
                                         err = ex
                                     End Try
                                 End Sub)
            th.IsBackground = True
            Dim t0 As Date
            ' A main form that shows dialogs modally (the /run player's) returns from showdialog2
            ' only when the dialog closes, so there the work starts and is waited for while the
            ' dialog is shown.
            AddHandler p.Shown, Sub()
                                    If Not p.Modal Then Return
                                    th.Start()
                                    t0 = Now
                                    While th.IsAlive AndAlso (timeout <= 0 OrElse (Now - t0).TotalMilliseconds < timeout)
                                        Application.DoEvents()
                                        Thread.Sleep(20)
                                    End While
                                    p.close()
                                End Sub
            extd.mainform.showdialog2(p)
            If (th.ThreadState And ThreadState.Unstarted) <> 0 Then
                th.Start()
                t0 = Now
            End If
            While th.IsAlive AndAlso (timeout <= 0 OrElse (Now - t0).TotalMilliseconds < timeout)
                Application.DoEvents()
                Thread.Sleep(20)
            End While
            If cur Is p Then cur = Nothing
            p.close()
            ' Shown once the dialog has closed (a message shown over it would close with it), and
            ' before fin: while a message is shown, a run's finish sets no status.
            If th.IsAlive Then extd.errmsg(Nothing, "Timed out: " & title)
            If err IsNot Nothing Then extd.errmsg(err, "Problem: " & title)
            If fin IsNot Nothing Then fin(res)
        End Sub

        ''' <summary>
        ''' Shows msg and pct (0-100) in the current progress dialog.
        ''' </summary>
        Public Shared Sub upd(ByVal msg As String, ByVal pct As Integer)
            Dim p As ProgressD = cur
            If p Is Nothing Then extd.dbg(msg) : Return
            Dim a As Action = Sub()
                                  p.lbl.Text = msg
                                  p.bar.Value = Math.Max(0, Math.Min(100, pct))
                              End Sub
            ' The label is asked, not the form: shown in the window, the dialog's controls live on the main
            ' form's panel, and the form itself may have no handle to say it is on another thread.
            If p.lbl.InvokeRequired Then p.lbl.BeginInvoke(a) Else a()
        End Sub

        Public Shadows Sub close() Implements hform.close
            MyBase.Close()
            RaiseEvent hclose()
        End Sub

        Public Shadows Sub load() Implements hform.load
        End Sub

        Public Shadows Sub focus() Implements hform.focus
        End Sub
    End Class

    ''' <summary>
    ''' A message box shown inside the main window; the program goes on at once, and done gets
    ''' the button the user pressed.
    ''' </summary>
    Public Class MessageBox2
        Inherits Form
        Implements hform

        Private done As msgboxDoneD
        Private result As DialogResult = DialogResult.Cancel

        Public Event hclose() Implements hform.hclose

        Public Shared Sub Show(ByVal msg As String)
            Show(msg, "Message", MessageBoxButtons.OK, Nothing)
        End Sub

        Public Shared Sub Show(ByVal msg As String, ByVal title As String, ByVal b As MessageBoxButtons, ByVal done As msgboxDoneD)
            If extd.mainform Is Nothing Then
                Dim r As DialogResult = MessageBox.Show(msg, title, b)
                If done IsNot Nothing Then done(r)
                Return
            End If
            Dim f As New MessageBox2
            f.done = done
            f.Text = title
            f.Size = New Size(400, 200)
            Dim t As New TextBox With {.Multiline = True, .ReadOnly = True, .BorderStyle = BorderStyle.None, .ScrollBars = ScrollBars.Vertical, .Text = msg}
            t.SetBounds(10, 10, 375, 100)
            f.Controls.Add(t)
            Dim rl As New List(Of DialogResult)
            Select Case b
                Case MessageBoxButtons.OK : rl.AddRange({DialogResult.OK})
                Case MessageBoxButtons.OKCancel : rl.AddRange({DialogResult.OK, DialogResult.Cancel})
                Case MessageBoxButtons.YesNo : rl.AddRange({DialogResult.Yes, DialogResult.No})
                Case MessageBoxButtons.YesNoCancel : rl.AddRange({DialogResult.Yes, DialogResult.No, DialogResult.Cancel})
                Case MessageBoxButtons.RetryCancel : rl.AddRange({DialogResult.Retry, DialogResult.Cancel})
                Case MessageBoxButtons.AbortRetryIgnore : rl.AddRange({DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore})
            End Select
            Dim x As Integer = 390 - rl.Count * 85
            For Each r As DialogResult In rl
                Dim bt As New Button With {.Text = r.ToString, .Tag = r}
                bt.SetBounds(x, 125, 80, 25)
                x += 85
                AddHandler bt.Click, Sub(s, e)
                                         f.result = CType(CType(s, Button).Tag, DialogResult)
                                         f.close()
                                     End Sub
                f.Controls.Add(bt)
            Next
            extd.mainform.showdialog2(f)
        End Sub

        Public Shadows Sub close() Implements hform.close
            MyBase.Close()
            RaiseEvent hclose()
            If done IsNot Nothing Then
                Dim d As msgboxDoneD = done
                done = Nothing
                d(result)
            End If
        End Sub

        Public Shadows Sub load() Implements hform.load
        End Sub

        Public Shadows Sub focus() Implements hform.focus
        End Sub
    End Class

    ''' <summary>
    ''' Base of the automatic tests: run is cleared to stop, log collects the results.
    ''' </summary>
    Public MustInherit Class test
        Public run As Boolean = True
        Public log As New List(Of String)
        Public Event newStat(ByVal s As String)

        Public Sub newStatus(ByVal s As String)
            RaiseEvent newStat(s)
        End Sub

        Public Overridable Function dotest(ByVal f As String) As Boolean
            Return False
        End Function

        Public Overridable Function save(ByVal f As String) As Boolean
            Return False
        End Function

        Public Overridable Function del(ByVal f As String) As Boolean
            Return False
        End Function
    End Class

    Public Class CleanUI
        Public Shared permi As Integer
    End Class

    Public Class Extensions
        Public Shared Sub trace(ByVal s As String)
            globals.trace(s)
        End Sub
    End Class

    ''' <summary>
    ''' An XML document that can be read from a file.
    ''' </summary>
    Public Class xmldocument2
        Inherits Xml.XmlDocument

        Public Sub Loadfile(ByVal f As String)
            Load(f)
        End Sub
    End Class

    ''' <summary>
    ''' A print preview with a button to pick the printer first.
    ''' </summary>
    Public Class MyPrintPreviewDialogWithPrinterSelect
        Inherits PrintPreviewDialog

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            Dim ts As ToolStrip = Controls.OfType(Of ToolStrip).FirstOrDefault
            If ts Is Nothing Then Return
            Dim b As New ToolStripButton("Printer...")
            AddHandler b.Click, Sub()
                                    Using pd As New PrintDialog
                                        pd.Document = Document
                                        If pd.ShowDialog(Me) = DialogResult.OK Then PrintPreviewControl.InvalidatePreview()
                                    End Using
                                End Sub
            ts.Items.Insert(0, b)
        End Sub
    End Class
End Namespace
