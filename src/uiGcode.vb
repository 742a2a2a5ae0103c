' Provides an editor dialog for a named list of "g91 x,y,z" move lines, which can also be played
' on a connected device. The dialog jogs the device by sending integer commands through the
' emulator bot, and it records the current position as new lines. gcodeD stores the name and the
' lines, serializes them into one ";"-separated string and turns each valid line into a
' `_scara.target` call. gpGcode owns a gcodeD and hands that same object to the dialog it creates,
' so edits made in the dialog land directly in the parameter's data.
Imports System.Text.RegularExpressions
Imports vpwidget
Imports vpwidget.globals

Public Class uiGcode
    Implements vpwidget.hform
    Public Event hclose() Implements vpwidget.hform.hclose
    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub
    Public Sub load() Implements vpwidget.hform.load
        uigcode_Load(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' xs, ys and zs hold the absolute target last sent to the device. Clicks change them, and insb
    ''' writes them out as a line.
    ''' </summary>
    Dim xs, ys, zs As Integer
    Public nm As gcodeD
    Dim conn As Boolean
    Private Sub upd()
        ' Command 1 followed by the three coordinates moves the device to that target.
        emulatorglob.emu.bot.sendInts({1, xs, ys, zs})
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        connect()
    End Sub
    Private Sub connect()
        ' doconnect runs with a 15000 timeout, and its result is passed to didconnect.
        ProgressD.run(Me, "Connect to device", 15000, AddressOf doconnect, mm.geth, AddressOf didconnect)
    End Sub
    Private Function doconnect() As Boolean
        d.hw = curhw.name
        d.custom = curhw.custom
        Return emu.getBot(curhw.runtype, True, False)
    End Function
    Private Sub didconnect(ByRef res As Integer)
        ' Only a result of 1 counts as connected. The target then starts at 5000,5000,0 and is
        ' sent at once.
        If res <> 1 Then Return
        conn = True
        xs = 5000
        ys = 5000
        zs = 0
        upd()
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        nm.nm = nameT.Text
        ' Mono's multi-line text box gives plain line feeds; the code splits on CrLf.
        nm.gc = gcodeT.Text.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
        ' Tag must hold a gpGcode. code() flattens the data into the ";"-separated form that
        ' setvalue parses back.
        CType(Tag, gpGcode).newvalue(nm.code())
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        close()
    End Sub

    Private Sub uigcode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        nameT.Text = nm.nm
        gcodeT.Text = nm.gc
    End Sub
    Private Sub dorel(ByVal dd() As Integer)
        emu.bot.sendInts({1, dd(0), dd(1), dd(2)})
        ' Each move is followed by a one-second pause, so playing n lines takes at least n
        ' seconds.
        Threading.Thread.Sleep(1000)
    End Sub
    Private Sub resetb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles resetb.Click
        ' Command 2 is sent with 1000,0,0. The fields are set to match, so later clicks offset
        ' from that point.
        emu.bot.sendInts({2, 1000, 0, 0})
        xs = 1000
        ys = 0
        zs = 0
    End Sub

    Private Sub insb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles insb.Click
        gcodeT.Text &= String.Format("g91 {0},{1},{2}{3}", xs, ys, zs, vbCrLf)
    End Sub

    Private Sub playb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles playb.Click
        Dim vv(2) As Integer
        ' Converting to bare line feeds first means lines split the same way whether they end in
        ' CrLf or Lf. Lines that vals rejects are skipped.
        For Each s As String In split(gcodeT.Text.Replace(vbCrLf, vbLf), vbLf)
            If nm.vals(vv, s) Then dorel(vv)
        Next
    End Sub

    Private Sub clearb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles clearb.Click
        gcodeT.Text = ""
    End Sub

    Private Sub xy_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles xy.MouseDown
        ' The click is measured from the centre of the control.
        Dim eX = e.X - xy.Width \ 2
        Dim eY = e.Y - xy.Height \ 2
        eX = adj(eX)
        eY = adj(eY)
        xs += eX
        ys += eY
        upd()
    End Sub
    ''' <summary>
    ''' Quantizes a pixel offset into a step size. For example, 10 gives 0, -30 gives -1, 50 gives
    ''' 10, 70 gives 100 and 95 gives 1000.
    ''' </summary>
    Private Function adj(ByVal t As Integer) As Integer
        Dim sg = Math.Sign(t)
        If Math.Abs(t) < 20 Then Return 0
        If Math.Abs(t) < 42 Then Return sg
        If Math.Abs(t) < 66 Then Return sg * 10
        If Math.Abs(t) < 91 Then Return sg * 100
        Return sg * 1000
    End Function

    Private Sub z_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles z.MouseDown
        Dim eY = e.Y - z.Height \ 2
        eY = adj(eY)
        ' The value is subtracted so that a click above centre, which has a negative Y, raises zs.
        zs -= eY
        upd()
    End Sub

    Public Sub focus() Implements vpwidget.hform.focus

    End Sub

End Class
Public Class gcodeD
    Public nm As String
    Public gc As String

    Public Function vals(ByVal vv() As Integer, ByVal s As String) As Boolean
        ' Only lowercase "g91" followed by three comma-separated signed integers matches, anywhere
        ' in the line. For example, "g91 -5, 10,0" yields -5,10,0.
        Dim hv As Match = Regex.Match(s, "g91\s+(-?\d+)\s*,\s*(-?\d+)\s*,\s*(-?\d+)\s*'?")
        ' When there is no match, the function returns the default False and leaves vv unchanged.
        If hv.Success Then
            vv(0) = vali(hv.Groups(1).Value)
            vv(1) = vali(hv.Groups(2).Value)
            vv(2) = vali(hv.Groups(3).Value)
            Return True
        End If
    End Function

    Public Function code() As String
        ' Name "a" with lines "g91 1,2,3" and "g91 4,5,6", each ending in CrLf, gives "a;g91
        ' 1,2,3;g91 4,5,6;".
        Return String.Format("{0};{1}", nm, gc.Replace(vbCrLf, ";"))

    End Function
    Sub parse(ByVal v As String)
        nm = Nothing
        gc = ""
        ' The first segment becomes the name. A name that contains ";" would therefore be split on
        ' reload.
        For Each s In v.Split(";"c)
            If nm Is Nothing Then
                nm = s
            Else
                If s.Trim Is "" Then
                Else
                    gc &= s & vbCrLf
                End If
            End If
        Next
    End Sub

    Function ardcode() As String()
        Dim vc(2) As Integer
        Dim rr As New List(Of String)
        For Each s In split(gc, vbCrLf)
            If vals(vc, s) Then
                ' The same vc array is reused, and only matching lines add an entry.
                rr.Add(String.Format("_scara.target({0},{1},{2});", vc(0), vc(1), vc(2)))

            End If
        Next
        Return rr.ToArray

    End Function
End Class

Public Class gpGcode
    Inherits visualParam
    Dim nm As New gcodeD
    Public Overrides Function getcode(ByRef ll() As String) As String()
        Return nm.ardcode
    End Function
    Public Overrides Sub emulate()
    End Sub
    Public Overrides Function createMyForm() As vpwidget.hform
        Dim res As New uiGcode
        ' Both objects share one gcodeD, so the form writes straight into this parameter's data.
        res.nm = nm
        Return res
    End Function


    Public Overrides Sub draw(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        ' The width of 37 and height of 19 match the minimums used in measure.
        g.FillRectangle(Brushes.Yellow, x, y, Math.Max(37, size.Width), 19)
        g.DrawString(nm.nm, vplib.Globals.bfont, Brushes.Black, x, y)
    End Sub
    Public Overrides Sub setvalue(ByVal newvalue As String)
        nm.parse(newvalue)
        value = newvalue
    End Sub
    Public Overrides Sub measure()
        size.Width = Math.Max(37, extd.MeasureString(nm.nm, vplib.Globals.bfont).Width)
        size.Height = 19
    End Sub
End Class
