Imports System.IO
Imports System.Text.RegularExpressions

Namespace vpwidget
    ''' <summary>
    ''' Shared state of the libraries and the program: the current device d, the environment extd,
    ''' and small string/number helpers.
    ''' </summary>
    Public Module globals
        Public d As compilerC = New compilerC
        Public extd As Extdata = New Extdata
        Public Const vbCr As String = ControlChars.Cr
        Public Const vbCrLF As String = ControlChars.CrLf
        Public changed As New Dictionary(Of String, String)

        ''' <summary>
        ''' value as Integer of a string: leading number, 0 if none.
        ''' </summary>
        Public Function vali(ByVal s As String) As Integer
            Dim v As Double = pval(s)
            If v > Integer.MaxValue Then Return Integer.MaxValue
            If v < Integer.MinValue Then Return Integer.MinValue
            Return CInt(Math.Truncate(v))
        End Function

        ''' <summary>
        ''' the i-th comma-separated number of s ("x,y").
        ''' </summary>
        Public Function vali2(ByVal s As String, ByVal i As Integer) As Integer
            If s Is Nothing Then Return 0
            Dim p As String() = s.Split(","c)
            If i < 0 Or i >= p.Length Then Return 0
            Return vali(p(i))
        End Function

        Public Function pvali(ByVal s As String) As Integer
            Return vali(s)
        End Function

        ''' <summary>
        ''' value as Double of a string: leading number, 0 if not a number.
        ''' </summary>
        Public Function pval(ByVal s As String) As Double
            If s Is Nothing Then Return 0
            Dim m As Match = Regex.Match(s.Trim, "^[-+]?(\d+\.?\d*|\.\d+)([eE][-+]?\d+)?")
            If Not m.Success Then Return 0
            Dim v As Double
            If Double.TryParse(m.Value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) Then Return v
            Return 0
        End Function

        Public Function inrange(ByVal v As Integer, ByVal lo As Integer, ByVal hi As Integer) As Integer
            If v < lo Then Return lo
            If v > hi Then Return hi
            Return v
        End Function

        ''' <summary>
        ''' the items joined with sep between them.
        ''' </summary>
        Public Function joinc(ByVal l As IEnumerable(Of String), ByVal sep As String) As String
            If l Is Nothing Then Return ""
            Return String.Join(sep, l)
        End Function

        ''' <summary>
        ''' the items joined with sep between them (array/list form).
        ''' </summary>
        Public Function joind(ByVal l As IEnumerable(Of String), ByVal sep As String) As String
            If l Is Nothing Then Return ""
            Return String.Join(sep, l)
        End Function

        ''' <summary>
        ''' s split at every occurrence of the (multi-character) separator sep.
        ''' </summary>
        Public Function split(ByVal s As String, ByVal sep As String) As String()
            If s Is Nothing Then Return New String() {}
            If String.IsNullOrEmpty(sep) Then Return New String() {s}
            Return s.Split(New String() {sep}, StringSplitOptions.None)
        End Function

        Public Function asc(ByVal c As Char) As Integer
            Return AscW(c)
        End Function

        Public Function chr(ByVal i As Integer) As String
            Return ChrW(i).ToString
        End Function

        Public Sub trace(ByVal s As String)
            Tracer(s, 0)
        End Sub

        ''' <summary>
        ''' a trace line on the console and in the trace log.
        ''' </summary>
        Public Sub Tracer(ByVal s As String, Optional ByVal lev As Integer = 0)
            Console.WriteLine(s)
            System.Diagnostics.Trace.WriteLine(s)
        End Sub
    End Module
End Namespace
