Imports System.IO

Namespace GUIBase
    Public Delegate Sub paramClickD(ByVal p As Point, ByVal f As Integer)
    Public Delegate Sub textBoxDoneD(ByVal name As String, ByVal value As String)

    ''' <summary>
    ''' What the mouse over a gui block means: the cursor, and the mode (0 moves the block; the
    ''' blocks use other values for their own areas).
    ''' </summary>
    Public Class moveres
        Public curs As Cursor
        Public mode As Integer
        Public Sub New(ByVal c As Cursor, ByVal m As Integer)
            curs = c
            mode = m
        End Sub
    End Class

    ''' <summary>
    ''' The background images (fileS, a file path or "") and colours (colorS) of a gui block.
    ''' colorS(0) is the background, colorS(1) the foreground.
    ''' </summary>
    Public Class spritesC
        Public fileS As String() = {}
        Public colorS As Color() = {}
        Private imgs As New Dictionary(Of String, Image)

        Public Sub init(ByVal n As Integer)
            ReDim fileS(n - 1)
            ReDim colorS(n - 1)
            For i As Integer = 0 To n - 1
                fileS(i) = ""
                colorS(i) = If(i = 0, Color.White, Color.Black)
            Next
        End Sub

        ''' <summary>
        ''' fills r with sprite i: its image when it has one, else its colour.
        ''' </summary>
        Public Sub fillRectangle(ByVal g As Graphics, ByVal i As Integer, ByVal r As Rectangle)
            If g Is Nothing OrElse i < 0 OrElse i >= colorS.Length Then Return
            Dim f As String = fileS(i)
            If f > "" Then
                Dim im As Image = Nothing
                If Not imgs.TryGetValue(f, im) AndAlso File.Exists(f) Then
                    Try
                        im = Image.FromFile(f)
                    Catch
                        im = Nothing
                    End Try
                    imgs(f) = im
                End If
                If im IsNot Nothing Then
                    g.DrawImage(im, r)
                    Return
                End If
            End If
            Using b As New SolidBrush(colorS(i))
                g.FillRectangle(b, r)
            End Using
        End Sub
    End Class

    ''' <summary>
    ''' The base of every GUI block: a panel on the sheet at rect (from the block's position and
    ''' size), whose content area is rct. The owning block handles the three events.
    ''' </summary>
    Public Class gui
        Public Event mouseevt(ByVal sender As Object, ByVal e As MouseEventArgs)
        Public Event setVarE(ByVal var As String, ByVal value As Object)
        Public Event setParamE(ByVal var As String, ByVal value As String)

        Public sprites As New spritesC
        Public rect As Rectangle
        Public rct As Rectangle
        Public myFont As Font = vplib.Globals.bfont
        Public myBrush As Brush = Brushes.Black
        Public setpoints As Single()
        Public mySheet As Control
        Public values As New Dictionary(Of String, Object)
        Public name As String = ""
        Public title As String = ""
        Public state As String = ""
        Public mode As Integer
        Public myblock As Object
        Public ctrl As Control
        Public basedir As String = ""
        ' left and top margins of the content area
        Public xoff As Integer
        Public yoff As Integer
        Public titleParam As wizardgui.paramI

        ''' <summary>
        ''' content area: rect less the left and top margins.
        ''' </summary>
        Protected Sub layout()
            rct = New Rectangle(rect.X + xoff, rect.Y + yoff, Math.Max(0, rect.Width - xoff), Math.Max(0, rect.Height - yoff))
        End Sub

        ''' <summary>
        ''' the numbers of a "a,b,..." text.
        ''' </summary>
        Protected Shared Function nums(ByVal s As String) As Single()
            Dim p As String() = If(s, "").Split(","c)
            Dim r(p.Length - 1) As Single
            For i As Integer = 0 To p.Length - 1
                r(i) = CSng(Val(p(i).Trim))
            Next
            Return r
        End Function

        ''' <summary>
        ''' new live values were put into values; True when the block must be drawn again.
        ''' </summary>
        Public Overridable Function updateDynamic() As Boolean
            Return False
        End Function

        Public Overridable Sub drawStatic(ByVal g As Graphics)
            layout()
        End Sub

        ''' <summary>
        ''' draws the live part; True when the background must be drawn again.
        ''' </summary>
        Public Overridable Function drawDynamic(ByVal g As Graphics) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' a block parameter changed: font, brush, position ("x,y"), size ("w,h"), setpoints
        ''' ("a,b,...") and title are kept here.
        ''' </summary>
        Public Overridable Sub updateParameter(ByVal item As String, ByVal value As Object)
            Select Case item
                Case "font"
                    If TypeOf value Is Font Then myFont = CType(value, Font)
                Case "brush"
                    If TypeOf value Is Brush Then myBrush = CType(value, Brush)
                Case "position"
                    Dim n = nums(CStr(value))
                    If n.Length >= 2 Then rect.Location = New Point(CInt(n(0)), CInt(n(1)))
                Case "size"
                    Dim n = nums(CStr(value))
                    If n.Length >= 2 Then rect.Size = New Size(CInt(n(0)), CInt(n(1)))
                Case "setpoints"
                    Dim n = nums(CStr(value))
                    If setpoints Is Nothing Then
                        setpoints = n
                    Else
                        Array.Copy(n, setpoints, Math.Min(n.Length, setpoints.Length))
                    End If
                Case "title"
                    title = CStr(value)
            End Select
            layout()
        End Sub

        Public Overridable Sub activate()
        End Sub

        Public Overridable Sub deactivate()
        End Sub

        Public Overridable Sub init()
        End Sub

        ''' <summary>
        ''' the cfg of the device changed.
        ''' </summary>
        Public Overridable Sub cfg()
        End Sub

        Public Overridable Function onMove(ByVal p As Point) As moveres
            Return New moveres(Cursors.SizeAll, 0)
        End Function

        Public Overridable Sub OnClick(ByVal p As Point)
        End Sub

        ''' <summary>
        ''' sets ctrl to the control that takes the keyboard when the block is clicked.
        ''' </summary>
        Public Overridable Sub makeControl()
        End Sub

        Public Overridable Sub rmControl()
            ctrl = Nothing
        End Sub

        Public Overridable Sub clear()
        End Sub

        ''' <summary>
        ''' "initialize", "run" or "stop".
        ''' </summary>
        Public Overridable Sub changeState(ByVal s As String)
            state = s
        End Sub

        Public Sub setMouseEvent(ByVal sender As Object, ByVal e As MouseEventArgs)
            RaiseEvent mouseevt(sender, e)
        End Sub

        Public Overridable Sub setvisible(ByVal v As Boolean)
            If ctrl IsNot Nothing Then ctrl.Visible = v
        End Sub

        Public Overridable Sub showContextMenu(ByVal c As Control, ByVal m As ContextMenuStrip, ByVal p As Point)
            m.Show(c, p)
        End Sub

        ''' <summary>
        ''' sets a parameter of the owning block to the text value, as a quoted string (the
        ''' blocks read it back with cfg.unesc).
        ''' </summary>
        Public Sub setparam(ByVal name As String, ByVal value As String)
            value = """" & If(value, "").Replace("\", "\\").Replace("""", "\""").Replace(vbLf, "\n").Replace(vbCr, "\r") & """"
            RaiseEvent setParamE(name, value)
        End Sub

        ''' <summary>
        ''' sets a variable of the program: "varlist" plus its name, or a parameter that names it.
        ''' </summary>
        Public Sub setVar(ByVal name As String, ByVal value As Object)
            RaiseEvent setVarE(name, value)
        End Sub

        Private Function sheet() As Control
            Return If(mySheet, vplib.Globals.gr)
        End Function

        ''' <summary>
        ''' puts the block's control on the sheet over the content area and gives it the keyboard.
        ''' </summary>
        Public Sub needControl()
            If ctrl Is Nothing Then makeControl()
            Dim s = sheet()
            If ctrl Is Nothing OrElse s Is Nothing Then Return
            ctrl.Bounds = rct
            If Not s.Controls.Contains(ctrl) Then s.Controls.Add(ctrl)
            ctrl.BringToFront()
            ctrl.Focus()
        End Sub

        ''' <summary>
        ''' a text box at x,y on the sheet; Enter calls cb(title, text), Escape or leaving drops it.
        ''' </summary>
        Public Sub showTextBox(ByVal cb As textBoxDoneD, ByVal x As Integer, ByVal y As Integer, ByVal text As String, ByVal title As String)
            Dim s = sheet()
            If s Is Nothing Then Return
            Dim tb As New TextBox()
            tb.Font = myFont
            tb.Text = text
            tb.Location = New Point(x, y)
            tb.Width = Math.Max(60, rect.Right - x)
            Dim done As Boolean = False
            Dim finish = Sub(ok As Boolean)
                             If done Then Return
                             done = True
                             s.Controls.Remove(tb)
                             If ok Then cb(title, tb.Text)
                             tb.Dispose()
                         End Sub
            AddHandler tb.KeyDown, Sub(o, e)
                                       If e.KeyCode = Keys.Enter Then
                                           e.SuppressKeyPress = True
                                           finish(True)
                                       ElseIf e.KeyCode = Keys.Escape Then
                                           e.SuppressKeyPress = True
                                           finish(False)
                                       End If
                                   End Sub
            AddHandler tb.LostFocus, Sub(o, e) finish(False)
            s.Controls.Add(tb)
            tb.BringToFront()
            tb.Focus()
            tb.SelectAll()
        End Sub
    End Class

    ''' <summary>
    ''' Sets up the sheet background widget from the device cfg after a run starts. The cfg has
    ''' no background entry to apply yet.
    ''' </summary>
    Public Class WidgetBgnd
        Public Shared Sub fromcfg()
        End Sub
    End Class
End Namespace
