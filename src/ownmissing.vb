Imports System.Xml
Imports System.IO

''' <summary>Search index of the Find window: the blocks whose texts contain f.</summary>
Public Class indexC
    ''' <summary>
    ''' The search text. When it is Nothing or empty, add never records a match, so the index stays
    ''' empty.
    ''' </summary>
    Public f As String
    Public rect As Rectangle
    ''' <summary>
    ''' Blocks in the order they first matched, each at most once, because add checks Contains
    ''' before adding.
    ''' </summary>
    Public match As New List(Of blockC)
    Public Sub New(f As String)
        Me.f = f
    End Sub
    ''' <summary>
    ''' A Nothing array adds nothing. Otherwise each string is tested through the single-string add,
    ''' so a block with several matching texts is still listed once.
    ''' </summary>
    Public Sub add(b As blockC, s() As String)
        If s Is Nothing Then Return
        For Each t As String In s
            add(b, t)
        Next
    End Sub
    Public Sub add(b As blockC, s As String)
        If s Is Nothing OrElse f Is Nothing OrElse f = "" Then Return
        ' Ordinal, case-insensitive substring test: with f "led", the text "Blink LED" matches.
        If s.IndexOf(f, StringComparison.OrdinalIgnoreCase) >= 0 AndAlso Not match.Contains(b) Then match.Add(b)
    End Sub
End Class

''' <summary>The custom gui objects of the sheet's blocks.</summary>
Public Class blksgui
    Implements IEnumerable(Of GUIBase.gui)
    Public Function GetEnumerator() As IEnumerator(Of GUIBase.gui) Implements IEnumerable(Of GUIBase.gui).GetEnumerator
        ' The gui objects are collected into a new list first, so the enumeration does not follow
        ' later changes to _blks. Blocks without a cgui are skipped, and a Nothing _blks gives an
        ' empty enumeration.
        Dim l As New List(Of GUIBase.gui)
        If _blks IsNot Nothing Then
            For Each b As blockC In _blks
                If b.cgui IsNot Nothing Then l.Add(b.cgui)
            Next
        End If
        Return l.GetEnumerator()
    End Function
    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class

''' <summary>The sheet's blocks, topmost (last drawn) first.</summary>
Public Class blksrev
    Implements IEnumerable(Of blockC)
    Public Function GetEnumerator() As IEnumerator(Of blockC) Implements IEnumerable(Of blockC).GetEnumerator
        ' Reversing a copy leaves the order of _blks itself unchanged.
        Dim l As New List(Of blockC)
        If _blks IsNot Nothing Then l.AddRange(_blks)
        l.Reverse()
        Return l.GetEnumerator()
    End Function
    Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
        Return GetEnumerator()
    End Function
End Class

''' <summary>
''' Integer expression evaluator of the emulator. Numbers (decimal, $hex, %binary, 0x..), names
''' (read through the ctxC), parentheses, unary - ! ~ not, * / // % mod, + -, &lt;&lt; &gt;&gt;, &amp; | ^,
''' comparisons (= == &lt;&gt; != &lt; &gt; &lt;= =&lt; &gt;= =&gt;) giving 1/0 (true is 1, as the emulator
''' reads conditions), and/&amp;&amp;, or/||.
''' </summary>
Public Class eval
    ''' <summary>
    ''' The context, the text and the cursor are shared by every parse function below. Each function
    ''' reads from i onward and leaves i after what it consumed.
    ''' </summary>
    Private c As ctxC, s As String, i As Integer
    Public Sub New(c As ctxC, s As String)
        Me.c = c
        ' A Nothing text becomes "", which val rejects, because prim finds no operand.
        Me.s = If(s, "")
    End Sub
    ''' <summary>
    ''' Resetting i lets one instance be evaluated again. Text left after a full expression throws:
    ''' "1+2 x" parses 3, then stops at "x".
    ''' </summary>
    Public Function val() As Integer
        i = 0
        Dim r As Integer = orx()
        skip()
        If i < s.Length Then Throw New Exception("Cannot evaluate:" & s)
        Return r
    End Function
    Private Sub skip()
        While i < s.Length AndAlso Char.IsWhiteSpace(s(i))
            i += 1
        End While
    End Sub
    ' takes one of the operators when it stands next; words need a non-name character after them
    Private Function take(ParamArray ops() As String) As String
        skip()
        For Each o As String In ops
            ' The match ignores case, so "OR" and "Mod" work as well. Longer operators are listed
            ' before their prefixes ("<=" before "<"), so they are taken whole.
            If String.Compare(s, i, o, 0, o.Length, True) = 0 Then
                ' A word operator followed by a letter, digit or "_" is part of a name: in "orx",
                ' "or" is not taken.
                If Char.IsLetter(o(0)) AndAlso i + o.Length < s.Length AndAlso (Char.IsLetterOrDigit(s(i + o.Length)) Or s(i + o.Length) = "_"c) Then Continue For
                i += o.Length
                Return o
            End If
        Next
        Return Nothing
    End Function
    Private Function orx() As Integer
        Dim r As Integer = andx()
        While take("||", "or") IsNot Nothing
            Dim b As Integer = andx()
            ' Both sides are always evaluated, and the result is reduced to 1 or 0.
            r = If(r <> 0 Or b <> 0, 1, 0)
        End While
        Return r
    End Function
    Private Function andx() As Integer
        Dim r As Integer = cmpx()
        While take("&&", "and") IsNot Nothing
            Dim b As Integer = cmpx()
            r = If(r <> 0 And b <> 0, 1, 0)
        End While
        Return r
    End Function
    Private Function cmpx() As Integer
        Dim r As Integer = bitx()
        Do
            ' "=<" and "=>" come before "=", so "a=<b" is not read as "a=" followed by "<b".
            Dim o As String = take("==", "<>", "!=", "<=", "=<", ">=", "=>", "<", ">", "=")
            If o Is Nothing Then Return r
            Dim b As Integer = bitx()
            ' Comparisons chain left to right: "1<2<3" is (1<2)<3, which is 1<3, giving 1.
            Select Case o
                Case "==", "=" : r = If(r = b, 1, 0)
                Case "<>", "!=" : r = If(r <> b, 1, 0)
                Case "<=", "=<" : r = If(r <= b, 1, 0)
                Case ">=", "=>" : r = If(r >= b, 1, 0)
                Case "<" : r = If(r < b, 1, 0)
                Case ">" : r = If(r > b, 1, 0)
            End Select
        Loop
    End Function
    Private Function bitx() As Integer
        Dim r As Integer = shx()
        Do
            skip()
            ' A doubled "||" or "&&" is left for orx and andx. Otherwise "|" would take its first
            ' character as a bitwise or.
            If i + 1 < s.Length AndAlso (s.Substring(i, 2) = "||" Or s.Substring(i, 2) = "&&") Then Return r
            Dim o As String = take("|", "&", "^")
            If o Is Nothing Then Return r
            Dim b As Integer = shx()
            Select Case o
                Case "|" : r = r Or b
                Case "&" : r = r And b
                Case "^" : r = r Xor b
            End Select
        Loop
    End Function
    Private Function shx() As Integer
        Dim r As Integer = addx()
        Do
            Dim o As String = take("<<", ">>")
            If o Is Nothing Then Return r
            Dim b As Integer = addx()
            ' VB masks an Integer shift count to its low 5 bits, so 1<<33 gives 2. ">>" keeps the
            ' sign.
            r = If(o = "<<", r << b, r >> b)
        Loop
    End Function
    Private Function addx() As Integer
        Dim r As Integer = mulx()
        Do
            Dim o As String = take("+", "-")
            If o Is Nothing Then Return r
            Dim b As Integer = mulx()
            r = If(o = "+", r + b, r - b)
        Loop
    End Function
    Private Function mulx() As Integer
        Dim r As Integer = unx()
        Do
            ' "//" precedes "/" so it is taken whole. "//", "%" and "mod" all give the remainder,
            ' while "/" is integer division: 7/2 gives 3 and 7//2 gives 1. A zero divisor throws.
            Dim o As String = take("//", "*", "/", "%", "mod")
            If o Is Nothing Then Return r
            Dim b As Integer = unx()
            Select Case o
                Case "*" : r = r * b
                Case "/" : r = r \ b
                Case Else : r = r Mod b
            End Select
        Loop
    End Function
    Private Function unx() As Integer
        ' Prefix operators recurse, so "--5" gives 5 and "!!3" gives 1. "!" and "not" are logical
        ' (1/0), while "~" inverts every bit.
        Dim o As String = take("-", "!", "~", "not", "+")
        If o Is Nothing Then Return prim()
        Dim r As Integer = unx()
        Select Case o
            Case "-" : Return -r
            Case "~" : Return Not r
            Case "+" : Return r
            Case Else : Return If(r = 0, 1, 0)
        End Select
    End Function
    Private Function prim() As Integer
        skip()
        ' The text ended where an operand was expected, as in "3+".
        If i >= s.Length Then Throw New Exception("Cannot evaluate:" & s)
        Dim ch As Char = s(i)
        If ch = "("c Then
            i += 1
            Dim r As Integer = orx()
            If take(")") Is Nothing Then Throw New Exception("Missing ) in:" & s)
            Return r
        End If
        Dim st As Integer = i
        ' "$" or "0x"/"0X" starts a hex number. Underscores separate digits and are removed before
        ' conversion: "$1_F" gives 31.
        If ch = "$"c Or (ch = "0"c AndAlso i + 1 < s.Length AndAlso (s(i + 1) = "x"c Or s(i + 1) = "X"c)) Then
            i += If(ch = "$"c, 1, 2)
            st = i
            While i < s.Length AndAlso (Uri.IsHexDigit(s(i)) Or s(i) = "_"c)
                i += 1
            End While
            Return CInt(Convert.ToInt64(s.Substring(st, i - st).Replace("_", ""), 16) And &HFFFFFFFFL)
        ElseIf ch = "%"c Then
            i += 1
            st = i
            While i < s.Length AndAlso (s(i) = "0"c Or s(i) = "1"c Or s(i) = "_"c)
                i += 1
            End While
            Return CInt(Convert.ToInt64(s.Substring(st, i - st).Replace("_", ""), 2) And &HFFFFFFFFL)
        ElseIf Char.IsDigit(ch) Then
            ' Decimal digits with optional underscores: "1_000" gives 1000.
            While i < s.Length AndAlso (Char.IsDigit(s(i)) Or s(i) = "_"c)
                i += 1
            End While
            Return CInt(Long.Parse(s.Substring(st, i - st).Replace("_", "")))
        ElseIf Char.IsLetter(ch) Or ch = "_"c Then
            ' Names may contain dots, so "a.b" is looked up as one name.
            While i < s.Length AndAlso (Char.IsLetterOrDigit(s(i)) Or s(i) = "_"c Or s(i) = "."c)
                i += 1
            End While
            Dim nm As String = s.Substring(st, i - st)
            ' an array element: name[index]
            If take("[") IsNot Nothing Then
                ' The index is a full expression, so with i at 2, "arr[i+1]" is looked up as
                ' "arr[3]".
                Dim ix As Integer = orx()
                take("]")
                nm = nm & "[" & ix & "]"
            End If
            ' true and false are recognised in any case, before the context is consulted.
            If nm.ToLower = "true" Then Return 1
            If nm.ToLower = "false" Then Return 0
            ' A name with an empty value counts as 0.
            Dim v As String = c(nm)
            If v = "" Then Return 0
            ' A name whose value is the very text being evaluated goes to vali, instead of
            ' evaluating the same text again without end.
            If v = s Then Return vali(v)
            ' A value is itself an expression and is evaluated with the same context, so x may
            ' stand for "y+1".
            Return New eval(c, v).val()
        End If
        ' Any other character, such as "#", cannot start an operand.
        Throw New Exception("Cannot evaluate:" & s)
    End Function
End Class

''' <summary>The "turn" parameter: a number shown in a plain box.</summary>
Public Class gpMove
    Inherits visualParam
    Public Overrides Function createMyForm() As hform
        ' The wizard is a single-value box with this title and label.
        Return New uiValue("Move Wizard", "Angle (degrees):")
    End Function
End Class

''' <summary>The "opencv" parameter: a number shown in a plain box.</summary>
Public Class gpOpenCV
    Inherits visualParam
    Public Overrides Function createMyForm() As hform
        ' The same single-value box as gpMove, with its own title and label.
        Return New uiValue("Vision Wizard", "Vision setting:")
    End Function
End Class

''' <summary>A dialog listing a block's properties.</summary>
Public Class blockproperties
    Inherits Form
    Private lv As New ListView
    Public Sub New()
        Text = "Block properties"
        Width = 420
        Height = 360
        StartPosition = FormStartPosition.CenterParent
        lv.Dock = DockStyle.Fill
        lv.View = System.Windows.Forms.View.Details
        lv.FullRowSelect = True
        lv.Columns.Add("Property", 140)
        lv.Columns.Add("Value", 250)
        Controls.Add(lv)
        ' a Close button (also Enter and Escape): the dialog has no title bar without a window manager
        Dim ok As New Button
        ok.Text = "Close"
        ' WinForms docks the control added last first, so the button takes the bottom strip and
        ' the list fills the rest.
        ok.Dock = DockStyle.Bottom
        ok.DialogResult = DialogResult.OK
        Controls.Add(ok)
        AcceptButton = ok
        CancelButton = ok
    End Sub
    Private Sub addp(n As String, v As Object)
        ' A Nothing value shows as an empty cell.
        lv.Items.Add(New ListViewItem(New String() {n, If(v Is Nothing, "", v.ToString)}))
    End Sub
    Public Sub init(b As blockC)
        ' Rows are appended, so each call to init adds a further set.
        addp("name", b.nameArg)
        ' The class row appears only when the block has an l.
        If b.l IsNot Nothing Then addp("class", b.l.clas)
        addp("id", b.id)
        addp("code", b.code)
        addp("shape", b.shape)
        addp("position", b.bx & " " & b.by)
        addp("size", b.bWidth & " x " & b.bLength)
        addp("help", b.help)
        ' One row per parameter follows the fixed rows.
        For Each p As param In b.bParam
            addp("param " & p.name, p.value)
        Next
    End Sub
End Class

''' <summary>The file a tab's code is viewed in, and its time stamp.</summary>
Public Class vcc
    Public tab As tabC
    Public file As String
    ''' <summary>
    ''' viewcode sets this from File.GetLastWriteTime right after writing the file, so a later write
    ''' time shows the file has changed.
    ''' </summary>
    Public d As Date
End Class
