' Describes one imported source file and turns its contents into callable functions. The default
' text property and init parse an entry such as "+lib.nxc*Red*tab*opts" into path, include flag,
' color, tab and options, and relative_path and ipath turn it back into text. doImport reads the
' file and, depending on its extension, scans class headers, XML block sections or line
' declarations. It calls makeb for each function found, which wraps it in an importedFuncC and
' adds it to the given importedC. loadLineBlks separately loads the file's blocks into iblks by
' borrowing the global _blks list.
Imports vpwidget.globals
Imports System.Text.RegularExpressions
Imports System.IO
Public Class importedFileC
    'options
    Public options As String
    ''' <summary>
    ''' Full path with any "+" marker already removed by init.
    ''' </summary>
    Public abs_file As String
    Public color As String
    Public tab As String
    Public declar As String
    Public ini As String
    Public xml As Xml.XmlNode
    Public iblks As New List(Of blockC)  'blocks from single import file. not for *.h
    Public wdate As DateTime
    Public include As Boolean
    Public islib As Boolean
    Public direct As Boolean 'direct include. not recursive
    Public bot As Boolean 'bottom in file tree
    Function getdir() As String
        Return extd.getdir(abs_file)
    End Function
    ''' <summary>
    ''' Builds the function entry. An included file exposes bare names, while other files prefix the
    ''' object name and ".". For example, with object "m", name "go" and addp set, the caller is
    ''' named "m.go".
    ''' </summary>
    Sub makeb(myl As importedC, ob As objC, name As String, par As String, addp As Boolean, Optional rm_ As Boolean = True)
        ' name(0) needs a non-empty name, which every regex \w+ group passed here satisfies. The
        ' header parser passes rm_ False because its names start with "_".
        If name(0)="_" Then 
            If rm_ Then Return 'local functions start with _, no additions.
        End If
        Dim prf As String = If(include, "", ob.name & ".")
        Dim tb As String = If(tab = "", "functions", tab)
        ' "_null" is treated as an empty parameter list.
        If par = "_null" Then par = ""
        Dim bInc As New importedFuncC
        ' init always returns True, so every function reaching here is added.
        If bInc.init(prf & name & par,
                     If(addp, prf, "") & name, par, tab, tb & ".",
                     ob.name, ob.fullfile, Color) Then
            myl.add(bInc)
        End If
    End Sub


    Default Property text(ByVal base As String) As String
        Get
            Return String.Format("{0}*{1}*{2}*{3}", ipath(base), color, tab, options)
        End Get
        Set(value As String) 'format ?file.nxc color tab
            ' The groups are greedy, so extra "*" characters stay in the file part. Only options
            ' may be empty. A value that does not match leaves the object unchanged.
            Dim m As Match = Regex.Match(value, "(.+)\*(.+)\*(.+)\*(.*)")
            If m.Success Then
                init(False, base, m.Groups (1).Value, m.Groups(2).Value, m.Groups(3).Value, m.Groups(4).Value)
            End If
        End Set
    End Property

    Function relative_path(ByVal base As String) As String
        If islib then
            ' Library files are shown relative to the user Libraries folder behind "(LIB)", which
            ' init expands back.
            Return "(LIB)" & abs_file.Substring(pcmb(extd.userdir,"Build", "Libraries").Length)
        Else
            Return extd.GetRelativePath(base, abs_file)
        End If
    End Function
    Function ipath(ByVal base As String) As String
        Return (If (include, "+", "")) & relative_path(base) 
    End Function
    Function ifile() As String
        Return (If(include, "+", "")) & fileWoutExt
    End Function


    'check if file has changed not related to include
    Shared Sub checkchanged()
        ' chg becomes True when any imported file other than the current tab's has a write time
        ' different from the one doImport recorded.
        Dim chg As Boolean
        For Each ifl As importedFileC In importL.fileL
            If curTab.file <> ifl.abs_file And File.GetLastWriteTime(ifl.abs_file) <> ifl.wdate Then
                chg = True
            End If
        Next
        If Not chg Then Return

    End Sub

    ''' <summary>
    ''' Registers the file's object with mlib only if at least one function or import was found, and
    ''' stamps wdate first. Header files always count as found.
    ''' </summary>
    Public Sub doImport(myl As importedC, dir As Boolean)
        Dim iline As Boolean = True 'line imports
        ' .nxc files use "int" declarations, and other files use "pub" declarations and import
        ' directives.
        Dim mlb As Boolean = Path.GetExtension(abs_file) = ".nxc"
        Dim found As Boolean
        Try
            wdate = File.GetLastWriteTime(abs_file)
            Dim sl() As String = File.ReadAllLines(abs_file)
            Dim ob As objC = mlib.makeobj(Me)
            Dim m As Match
            Dim i As Integer
            Dim j As Integer
            If Path.GetExtension(abs_file) = ".h" Then
                found = True
                Dim line As String
                Dim inclass As Boolean
                Dim s As String = Nothing
                For i = 0 To sl.Length - 1
                    line = sl(i)
                    m = Regex.Match(line, "^class (\w+)")
                    If m.Success Then
                        s = m.Groups(1).Value
                        ' For example, "class Motor" with options "2" gives declar "Motor
                        ' _motor(2);" and the prefix "_motor.".
                        declar = String.Format("{0} _{1}{2};", s, s.ToLower,
                                               If(options > "", String.Format("({0})", options), ""))
                        s = "_" & s.ToLower() & "."
                    Else
                        m = Regex.Match(line, "^(\s*)public:")
                        If m.Success Then
                            ' The public: and private: lines only toggle inclass, and a new class
                            ' line does not reset it.
                            inclass = True
                        Else
                            m = Regex.Match(line, "^(\s*)private:")
                            If m.Success Then
                                inclass = False
                            Else
                                ' For example, "  void move(int a);" gives the name "move" and the
                                ' parameters "int a".
                                m = Regex.Match(line, "^\s*(.+)[*]?\s+(\w+)\s*\((.*)\)\s*;")
                                If inclass AndAlso m.Success Then
                                    makeb(myl, ob, s & m.Groups(2).Value, m.Groups(3).Value, False, False)
                                End If
                            End If
                        End If
                    End If
                Next
            Else
                For i = 0 To sl.Length - 1
                    Dim s As String = sl(i)
                    ' A block section starts with "{<" and runs to the first ">}", with the braces
                    ' dropped.
                    If s.StartsWith("{<") Then
                        m = Regex.Match(s, ">}")
                        Dim mtch As String
                        If m.Success Then
                            ' The substring ends at the ">" before "}", so "{<a/>}" yields "<a/>".
                            mtch = s.Substring(1, m.Index)
                        Else
                            mtch = s.Substring(1)
                            For j = i+1 To sl.Length - 1
                                m = Regex.Match(sl(j), ">}")
                                If m.Success Then
                                    mtch &= sl(j).Substring(0,m.Index+1)
                                    Exit For
                                End If
                                mtch &= vbcrlf & sl(j)
                            Next
                            ' i lands on the closing line, or past the end if there is none, so
                            ' Next resumes after the section.
                            i = j
                        End If
                        ' After any block section, line declarations in the rest of the file are
                        ' ignored.
                        iline = False
                        If mtch = "<skip/>" Then Exit For

                        Dim xmldocf As New System.Xml.XmlDocument
                        Try
                            ' The root wrapper lets several sibling elements parse as one
                            ' document. If process returns True, reading stops.
                            xmldocf.LoadXml("<blocks>" & mtch & "</blocks>")
                            If mlib.process(ob, xmldocf.FirstChild, mlib.tabL("functions"), mlib.tabL("functions").secL(""), Drawing.Color.Red) Then
                                Exit For
                            End If
                        Catch ex As Exception
                            ' Bad XML is reported and the scan continues with the next line.
                            extd.errmsg(ex, "Problem with xml:" & mtch, "")
                        End Try
                        Continue For
                    End If
                    If iline Then
                        If mlb Then 'nxc file
                            ' For example, "int drive(int a)" registers "drive" with "int a". The
                            ' lazy name still reaches the "(".
                            m = Regex.Match(s, "^int\s+(\w+?)\s*\((.*?)\)", RegexOptions.IgnoreCase)
                            If m.Success Then
                                makeb(myl, ob, m.Groups(1).Value, m.Groups(2).Value, False)
                                found = True
                            End If

                        Else
                            m = Regex.Match(s, "^pub\s+(\w+?)\s*\((.*?)\)", RegexOptions.IgnoreCase)
                            If m.Success Then
                                makeb(myl, ob, m.Groups(1).Value, m.Groups(2).Value, True)
                                found = True
                            Else
                                ' Reached only when no parenthesised list follows, giving a
                                ' function without parameters.
                                m = Regex.Match(s, "^pub\s+(\w+)", RegexOptions.IgnoreCase)
                                If m.Success Then
                                    found = True
                                    makeb(myl, ob, m.Groups(1).Value, "", True)
                                Else
                                    m = Regex.Match(s, "^{import:(.*)}", RegexOptions.IgnoreCase)
                                    If m.Success Then
                                        found = True
                                        ' Nested imports resolve against this file's directory and
                                        ' inherit dir.
                                        importL.addImport(m.Groups(1).Value, abs_dir, dir)
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
            If found Then
                'add into functions list
                mlib.objL(ob.name) = ob
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The sheet's block list is swapped out while load12b fills the global _blks, and restored
    ''' afterwards, so only iblks receives this file's top blocks.
    ''' </summary>
    Sub loadLineBlks(dir As String)
        Dim bls As List(Of blockC) = _blks
        _blks = new List(Of blockC)
        load12b(False, True, abs_file, dir, False, True, False)
        iblks = gettop()
        _blks = bls
    End Sub

    Sub init(dir As Boolean, base As String, rel As String, c As String, t As String, o As String) 'rel with +
        direct = dir
        include = rel.StartsWith("+")
        If include Then rel = rel.Substring(1)
        If rel.StartsWith("(LIB)") Then
            ' "(LIB)" is five characters, hence Substring(5).
            abs_file = pcmb(extd.userdir,"Build", "Libraries") & rel.Substring(5)
        Else
            abs_file = Path.GetFullPath(Path.Combine(base, rel))
        End If
        ' Decided from the final path, so a relative path that lands in the library folder counts
        ' too.
        islib = abs_file.StartsWith(pcmb(extd.userdir,"Build", "Libraries"))
        color = c
        tab = t
        options = o
    End Sub
    Function abs_dir() As String
        return extd.getdir(abs_file)
    End Function

    Function fileWoutExt() As String
        Return path.GetFileNameWithoutExtension(abs_file)
    End Function
    
    Function obj() As String    'object name for file
    ' For example, "my lib.nxc" gives "_my_lib".
    Return "_"&fileWoutExt.Replace(" ","_")
    End Function
    Public Sub New()

    End Sub

End Class
