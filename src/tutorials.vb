' Lists the tutorial exercises with their recorded progress and opens the chosen one as a guided
' exercise. The list is built from the tags of mm.TutorialStripMenuItem's entries. The Completed
' column comes from tutorials/progress.xml in the user folder, which readxml reads and savexml
' writes. Double-clicking an item or pressing Load closes the dialog and passes the path to dof.
' dof loads the file into a tab, has tutor parse it and repoints the tab to the user folder, then
' docks a tutorialp panel at the sheet's top right.
Imports vpwidget

Public Class tutorials
    Implements hform
    Public Event hclose() Implements hform.hclose

    ''' <summary>
    ''' Closes the form first and then raises hclose, so listeners see the dialog already closed.
    ''' </summary>
    Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Public selected As String
    Private updatecb As Boolean
    Sub load() Implements hform.load
    End Sub


    Shared Sub dotutorial()
        ' The list is filled before the dialog is shown through mm.showdialog2, and the form is
        ' disposed when that returns.
        Using qf As New tutorials
            qf.updateList()
            mm.showdialog2(qf)

        End Using
    End Sub

    Shared Sub dof(ByVal fn As String)
        ' A path that doesn't exist, including Nothing, is ignored with no message.
        If Not IO.File.Exists(fn) Then Exit Sub
        ' A panel already on the sheet stops checking and leaves it, as its close button does.
        For Each p In sheet.Controls.OfType(Of tutorialp).ToList()
            sheet.Controls.Remove(p)
            p.Timer1.Stop()
        Next
        tutor = New tutorC(fn)
        ' Any failure while loading or parsing is reported; the tab is still reset and repointed as
        ' below, but no panel is added over the broken exercise.
        Dim failed As Boolean
        Try
            ' tmode stays set only while loading and parsing, and is cleared after the Try whether
            ' or not it failed.
            tmode = True
            ' A "<stacks>" file is pasted into the current tab, so a new tab is made here unless the
            ' current one is unnamed, unchanged and empty, as load12b does for the program's own form.
            If curTab.named Or curTab.ischanged Or _blks.Count > 0 Then tabC.createNewTab()
            load12b(False, True, fn, IO.Path.GetDirectoryName(fn), False, False, False)
            ' load12b reports no read error for a file in another folder; it only clears fromfile.
            If Not fromfile Then Throw New IO.IOException("the file could not be read")
            tutor.parseblocks()
            ' The loaded blocks are cleared once tutor has parsed them, so the exercise starts on
            ' an empty sheet.
            _blks.Clear()
        Catch ex As Exception
            failed = True
            MessageBox2.Show("Problem reading tutorial:" & ex.Message)
        End Try

        tmode = False
        curTab.ischanged = True
        sheet.doUrefresh("open")

        ' The tab is pointed at a same-named file in the user folder and left unnamed, so a save
        ' goes there rather than into the tutorial's own folder.
        curTab.file = pcmb({vpwidget.globals.extd.userdir, IO.Path.GetFileName(fn)})
        curTab.dir = vpwidget.globals.extd.userdir
        curTab.named = False
        If failed Then Exit Sub

        Dim t As New tutorialp
        sheet.Controls.Add(t)
        t.Location = New Point(sheet.Right - t.Width, 10)
        ' The anchor keeps the panel against the sheet's right edge when the sheet is resized.
        t.Anchor = AnchorStyles.Top Or AnchorStyles.Right

    End Sub

    Private Sub tutChoose_DoubleClick(sender As Object, e As EventArgs) Handles tutChoose.DoubleClick
        ' The Tag holds the full path set by updateList.
        selected = CStr(tutChoose.SelectedItems.Item(0).Tag)
        Me.close()
        dof(selected)
    End Sub

    Private Sub loadB_Click(sender As Object, e As EventArgs) Handles loadB.Click

        ' With nothing selected, selected keeps its earlier value; if that is Nothing, dof returns
        ' at once.
        If tutChoose.SelectedIndices.Count > 0 Then
            selected = CStr(tutChoose.SelectedItems(0).Tag)
        End If
        Me.close()
        dof(selected)
    End Sub

    Private Function getfiles(ByVal dir As String) As List(Of String)
        Dim di As New IO.DirectoryInfo(dir)
        ' Only files directly in dir are returned, as full paths.
        Dim fileList As IO.FileInfo() = di.GetFiles("*.12b")
        Dim fi As IO.FileInfo

        Dim l As New List(Of String)

        For Each fi In fileList
            l.Add(fi.FullName)

        Next
        Return l
    End Function

    Private Sub readxml(ByVal fname As String, ByVal sdict As Dictionary(Of String, String))
        If Not IO.File.Exists(fname) Then Exit Sub
        Dim doc As New Xml.XmlDocument
        doc.Load(fname)
        For Each x As Xml.XmlElement In doc.GetElementsByTagName("tutorial")
            ' If a name appears twice, the later entry wins. A missing file leaves sdict
            ' unchanged.
            sdict(x.GetAttribute("name")) = x.GetAttribute("value")
        Next
    End Sub

    ''' <summary>
    ''' Keeps s as the progress of tutorial file f in the user's tutorials/progress.xml, under the
    ''' file's name without extension, as readxml reads it.
    ''' </summary>
    Shared Sub savexml(ByVal f As String, ByVal s As String)
        Dim fname = pcmb({vpwidget.globals.extd.userdir, "tutorials", "progress.xml"})
        Dim doc As New Xml.XmlDocument
        ' A new document gets a "progress" root element for savexml to add entries to.
        If IO.File.Exists(fname) Then doc.Load(fname) Else doc.AppendChild(doc.CreateElement("progress"))
        Dim fn = IO.Path.GetFileNameWithoutExtension(f)
        Dim x As Xml.XmlElement = Nothing
        For Each e As Xml.XmlElement In doc.GetElementsByTagName("tutorial")
            ' The loop doesn't stop at a match, so if names repeat, the last matching entry is
            ' updated.
            If e.GetAttribute("name") = fn Then x = e
        Next
        If x Is Nothing Then
            x = doc.CreateElement("tutorial")
            x.SetAttribute("name", fn)
            doc.DocumentElement.AppendChild(x)
        End If
        x.SetAttribute("value", s)
        ' Creates the tutorials folder first, so the very first save succeeds.
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(fname))
        doc.Save(fname)
    End Sub

    Private Sub tutsec_SelectedIndexChanged(sender As Object, e As EventArgs)
        If updatecb Then Exit Sub
        updateList()
    End Sub

    Private Sub updateList()
        updatecb = True
        updatecb = False
        With tutChoose
            Try
                Dim extfile = {vpwidget.globals.extd.userdir, "tutorials", "progress.xml"}
                Dim fname = pcmb(extfile)

                .SuspendLayout()
                .BeginUpdate()
                .Clear()
                .Columns.Add("Exercise")
                .Columns.Add("Completed")

                Dim maxw As Integer
                Dim maxw2 As Integer

                Dim sdict As New Dictionary(Of String, String)
                readxml(fname, sdict)

                Dim n As Integer
                Dim lh As Integer
                For Each tii As ToolStripMenuItem In mm.TutorialStripMenuItem.DropDownItems
                    ' Substring(1) drops the tag's first character; the rest is the tutorial's
                    ' path.
                    Dim f As String = CStr(tii.Tag).Substring(1)
                    Dim fn = IO.Path.GetFileNameWithoutExtension(f)

                    Dim item As New ListViewItem(fn)
                    ' Keyed by the file name without extension, as savexml writes it; an exercise
                    ' with no entry shows an empty cell.
                    Dim progress As String = If(sdict.ContainsKey(fn), sdict(fn), "")
                    item.SubItems.Add(progress)

                    item.Tag = f
                    .Items.Add(item)
                    ' Records the index of the previously chosen file so it is reselected; if none
                    ' matches, n stays 0 and the first item is selected.
                    If f = selected Then
                        n = lh
                    End If
                    Dim larr = CInt(vplib.Globals.globalgfx.MeasureString(f, .Font).Width)
                    If larr > maxw Then
                        maxw = larr
                    End If
                    larr = CInt(vplib.Globals.globalgfx.MeasureString(progress, .Font).Width)
                    If larr > maxw2 Then
                        maxw2 = larr
                    End If
                    lh += 1
                Next

                ' Column 0 is the widest measured path plus 80, capped at 100: a 15-pixel path
                ' gives 95, and a 60-pixel one gives 100.
                maxw = Math.Min(100, maxw + 80)
                maxw2 = Math.Min(1000, maxw2 + 80)

                .Columns(0).Width = maxw
                ' The Completed column takes the remaining width, less a 30-pixel margin.
                .Columns(1).Width = .Width - .Columns(0).Width - 30


                .SelectedIndices.Clear()
                If .Items.Count > 0 Then
                    .Items(n).EnsureVisible()
                    .Items(n).Selected = True
                    .Items(n).Focused = True
                End If
            Finally
                ' Runs even if reading progress.xml throws, so the list is never left suspended.
                .EndUpdate()
                .ResumeLayout()
            End Try
        End With
    End Sub

    Sub focus() Implements hform.focus
    End Sub
End Class
