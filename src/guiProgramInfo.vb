Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports GUIBase
Imports GUIBase.wizardgui
Imports vpwidget

Public Class guiProgramInfo
    Inherits wizardgui


    ''' <summary>
    ''' One field per panel row, each created in the constructor; drawStatic refills the values of
    ''' varT, arrayT and importT on every static redraw.
    ''' </summary>
    Private varT, arrayT, importT, moreT, titleT As paramI

    ''' <summary>
    ''' Each value is both the row id passed to createParam and the code that doc switches on to
    ''' decide what a click on that row opens.
    ''' </summary>
    Public Enum bb As Byte
        tit = 0
        var = 4
        arr = 8
        imp = 12
        mor = 16
    End Enum

    Public Sub New()
        clearParams()
        sprites.init(16)

        mySheet = globals.sheet
        setpoints = New Single(24) {}
        ' All rows share the doc handler, which tells the rows apart by their bb id.
        titleT = createParam(bb.tit, "Title:", AddressOf doc)
        If globals.pifo IsNot Nothing Then titleT.value = globals.pifo.name
        varT = createParam(bb.var, "Variables:", AddressOf doc)
        arrayT = createParam(bb.arr, "Arrays:", AddressOf doc)
        importT = createParam(bb.imp, "Import:", AddressOf doc)
        moreT = createParam(bb.mor, "More:", AddressOf doc)
        moreT.value = "tags/description/hardware"
    End Sub

    Private Sub setTitle(ByVal n As String, ByVal s As String)
        globals.pifo.name = s
        titleT.value = s
        globals.sheet.doUrefresh("title")
    End Sub

    ''' <summary>
    ''' Click handler for every row: f is the row's bb id and p the click point. The title row opens
    ''' an inline text box and returns at once; every other known row opens a modal dialog through
    ''' showdialog2 and disposes it when the dialog returns.
    ''' </summary>
    Private Sub doc(ByVal p As Point, ByVal f As Integer)
        Dim d As hform
        Select Case f
            Case bb.tit
                showTextBox(AddressOf setTitle, titleT.r.X, titleT.r.Y, globals.pifo.name, "Set title")
                Exit Sub
            Case bb.var
                d = New guiViewVarArray()
                CType(d, guiViewVarArray).isarray = False
            Case bb.arr
                d = New guiViewVarArray()
                CType(d, guiViewVarArray).isarray = True
            Case bb.imp

                ' Ctrl-click picks one imported file by position. Non-bot imports are walked in
                ' list order, and each name's measured width (name plus comma) is subtracted from
                ' the click offset. For example, with widths 20 and 30, a click at offset 35
                ' misses the first (35 ≥ 20), leaves 15, and lands in the second.
                If (Control.ModifierKeys And Keys.Control) = Keys.Control Then 'if holding ctrl
                    Dim xpos = p.X - importT.r.X
                    For Each impf As importedFileC In globals.importL.fileL
                        If impf.bot Then Continue For
                        Dim len = vpwidget.globals.extd.MeasureString(impf.fileWoutExt() & ",", myFont).Width
                        If xpos < len Then
                            Dim fn = impf.abs_file
                            ' Clicking the file already open in the current tab does nothing.
                            If fn = globals.curTab.file Then Exit Sub
                            ' Files ending in 12b are loaded into the editor. Other files go to
                            ' the shell, and if that throws they are opened in notepad.
                            If fn.EndsWith("12b") Then
                                globals.drag.hoverB = Nothing
                                files.load12b(0, 1, fn, globals.curTab.dir, 0, 0, True)
                            Else
                                Try
                                    Process.Start(fn)
                                Catch ex As Exception
                                    Process.Start("notepad", fn)
                                End Try
                            End If
                            Exit Sub
                        End If
                        xpos -= len
                    Next
                End If

                ' A plain click, or a ctrl-click past the last name, falls through to the import
                ' editor dialog.
                d = New editImportC()

            Case bb.mor
                d = New guiInfo

            Case Else
                Exit Sub
        End Select
        globals.mm.showdialog2(d)
        d.Dispose()
    End Sub

    ''' <summary>
    ''' Clears the list after joining it, so drawStatic can reuse one list for each row in turn.
    ''' </summary>
    Private Function mktxt(ByVal sl As List(Of String)) As String
        Dim ret = vpwidget.globals.joinc(sl, ",")
        sl.Clear()
        Return ret
    End Function

    Public Overrides Sub drawStatic(ByVal g As Graphics)
        Dim s = g.ClipBounds
        ' The clip is widened by one pixel because DrawRectangle paints its right and bottom edges
        ' at Width and Height. The caller's clip is restored at the end.
        g.SetClip(New Rectangle(rect.X, rect.Y, rect.Width + 1, rect.Height + 1), CombineMode.Intersect)
        sprites.fillRectangle(g, 0, rect)
        ' The outline is drawn only when the first sprite has no file name, that is, when it is
        ' empty or Nothing.
        If sprites.fileS(0) <= "" Then
            Using pn As New Pen(sprites.colorS(1))
                g.DrawRectangle(pn, rect)
            End Using
        End If
        Dim sl As New List(Of String)
        For Each v In globals.UIcodeGen.varsAll
            sl.Add(v)
        Next
        varT.value = mktxt(sl)

        For Each par In globals.definedArrays
            ' An array shows as name[max], e.g. key buf with max 10 becomes buf[10].
            sl.Add(String.Format("{0}[{1}]", par.Key, par.Value.max))
        Next
        arrayT.value = mktxt(sl)
        For Each imf As importedFileC In globals.importL.fileL
            If imf.bot Then Continue For
            ' An import with non-empty options shows as file(options); bot imports are skipped, as
            ' in doc.
            sl.Add(If(imf.options > "", String.Format("{0}({1})", imf.ifile(), imf.options), imf.ifile()))
        Next
        importT.value = mktxt(sl)
        sl.Add(vpwidget.globals.d.info())
        MyBase.drawStatic(g)

        g.SetClip(s)
    End Sub


End Class
