' Base for the editable parameters attached to a block. The value is plain text: newvalue passes
' it through the overridable setvalue filter and then raises newvalueE, while edit opens the
' subclass's dialog with this parameter in Tag and the value in Name, which is where valuemapper
' finds both. The other overridables are default drawing, sizing and code hooks that subclasses
' replace.
Imports vpwidget
Imports System.Windows.Forms
Imports System.Xml
Public MustInherit Class visualParam
    Implements candraw
    'everything is text processed by the parser  
    Public value As String
    Public type As String

    Public size As Drawing.Size
    Public mblock As blockC

    Public MustOverride Function createMyForm() As hform

    Public Overridable Sub emulate()
    End Sub

    Public Overridable Sub activate()
    End Sub

    Public Overridable Sub deactivate()
    End Sub

    Public Event newvalueE(ByVal newv As String)

    Public Sub newvalue(ByVal newv As String)
        Me.setvalue(newv)
        RaiseEvent newvalueE(newv)
    End Sub

    Public Overridable Sub setvalue(ByVal newvalue As String)
        'serves as a filter on newvalues
        value = newvalue
    End Sub

    Public Overridable Sub drawdynamic(ByVal g As System.Drawing.Graphics)
    End Sub

    Public Sub drawme()
        ' Queues the parameter for dynamic drawing only while its block is in _blks, and only
        ' once.
        If Not _blks.Contains(mblock) Then Exit Sub
        If dynamicParameters.Contains(Me) Then Exit Sub
        dynamicParameters.Add(Me)
    End Sub

    Public Overridable Sub draw(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        g.FillRectangle(Drawing.Brushes.Blue, New Drawing.Rectangle(x, y, size.Width, size.Height))
        g.DrawString(value, vplib.Globals.bfont, Drawing.Brushes.White, x, y)
    End Sub

    Public Overridable Sub measure()
        size.Width = 30
        size.Height = 30
    End Sub

    ''' <summary>
    ''' The dialog is disposed as soon as showdialog2 returns, so edits reach this parameter only
    ''' through calls it made before then, such as newvalue.
    ''' </summary>
    Public Overridable Sub edit(ByVal mf As Control)
        Dim dlgBase As hform = createMyForm()
        Dim f As Form = dlgBase
        f.Tag = Me
        f.Name = value
        mm.showdialog2(dlgBase)
        f.Dispose()
        f = Nothing
    End Sub

    'load and save.
    Public Overridable Function setvalue(ByVal _value As String, ByVal _throwex As Boolean) As String
        value = _value
        Return value
    End Function

    Public Overridable Sub setxml(ByVal v As XmlElement)
    End Sub

    ''' <summary>
    ''' The default inline code is the value text itself; gpTween returns "repeat" instead.
    ''' </summary>
    Public Overridable Sub getcode(ByRef c2 As String, ByRef rval As String)
        rval = value
    End Sub
    Public Overridable Function getvar() As String()
        'return a var to be allocated in this block.
        Return Nothing
    End Function
    Public Overridable Function getdat() As String
        'return a variable that will be in dat section
        Return Nothing
    End Function
    ''' <summary>
    ''' Nothing means no statements; gpMapper and gpTween return statements, and gpTween also fills
    ''' ll with extra lines.
    ''' </summary>
    Public Overridable Function getcode(ByRef ll() As String) As String()
        Return Nothing
    End Function
    Public Overridable Function liveEdit() As Boolean
        Return False
    End Function

    Public Overridable Function click(ByVal x As Integer, ByVal y As Integer) As Boolean 'implements candraw.click
        Return False
    End Function
    Public Overridable Function hover(ByVal x As Integer, ByVal y As Integer) As Cursor 'implements candraw.hover
        Return Nothing
    End Function
End Class
