' Stand-ins for the compilers that no package registry serves: the Propeller's Spin compiler, and those of the
' BASIC Stamp, the PICAXE and Aseba. Written from the program's callers (the compile of vplib's platform classes):
' each reads a source and either gives an image or the first error with its line. They check what a statement
' must have on its own line: closed strings and matching ( ) and [ ] outside comments (from the comment mark to
' the end of a line; Spin also has { } and {{ }} across lines). They do not translate the program: the image is a
' header (the platform's name, the source length) followed by the source, which the stand-in board takes as it is.
Imports System.Text

Namespace spin
    Public Class SpinCompiler
        ''' <summary>
        ''' Compiles the Spin lines of src. True with the image in img; else False with the
        ''' 1-based line and the message of the first error.
        ''' </summary>
        Public Shared Function compile(ByVal src As String(), ByRef img As Byte(), ByRef line As Integer, ByRef msg As String) As Boolean
            Return PlainCompiler.compile("SPIN", src, "'", True, img, line, msg)
        End Function
    End Class

    Public Class PlainCompiler
        ''' <summary>
        ''' Compiles the lines of src of platform name, whose comments start with comment (and,
        ''' when braces, also lie between { and }).
        ''' </summary>
        Public Shared Function compile(ByVal name As String, ByVal src As String(), ByVal comment As String, ByVal braces As Boolean, ByRef img As Byte(), ByRef line As Integer, ByRef msg As String) As Boolean
            Dim incomment As Integer = 0
            For i As Integer = 0 To src.Length - 1
                Dim st As New Stack(Of Char)
                Dim s As String = src(i)
                Dim j As Integer = 0
                While j < s.Length
                    Dim c As Char = s(j)
                    If incomment > 0 Then
                        If c = "{"c Then incomment += 1
                        If c = "}"c Then incomment -= 1
                    ElseIf String.CompareOrdinal(s, j, comment, 0, comment.Length) = 0 Then
                        Exit While
                    ElseIf braces And c = "{"c Then
                        incomment = 1
                    ElseIf c = """"c Then
                        Dim k As Integer = s.IndexOf(""""c, j + 1)
                        If k < 0 Then Return fail(i, "Unterminated string", line, msg)
                        j = k
                    ElseIf c = "("c Or c = "["c Then
                        st.Push(c)
                    ElseIf c = ")"c Or c = "]"c Then
                        Dim o As Char = If(c = ")"c, "("c, "["c)
                        If st.Count = 0 OrElse st.Pop <> o Then Return fail(i, "Unexpected """ & c & """", line, msg)
                    End If
                    j += 1
                End While
                If st.Count > 0 Then Return fail(i, "Expected """ & If(st.Peek = "("c, ")", "]") & """", line, msg)
            Next
            Dim body As Byte() = Encoding.UTF8.GetBytes(String.Join(vbLf, src))
            Dim h As Byte() = Encoding.ASCII.GetBytes(name)
            img = h.Concat(BitConverter.GetBytes(body.Length)).Concat(body).ToArray
            line = 0
            msg = ""
            Return True
        End Function

        Private Shared Function fail(ByVal i As Integer, ByVal m As String, ByRef line As Integer, ByRef msg As String) As Boolean
            line = i + 1
            msg = m
            Return False
        End Function
    End Class
End Namespace
