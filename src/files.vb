' Saves the current block program in one of several formats, with one handler class per format,
' all derived from fhandlerC and all overriding save to write to fn. The text handlers turn the
' blocks into XML with blks2code, fill named sections of the code generator (cgd("info"), "var",
' "fdef", "main") from that XML, then call fillTemplate and write the result as ASCII. The image,
' XML and archive handlers hand the work to getCodeImg, getxml and makeimg/savezip. The EXE
' handler gathers the program XML, device file, compiled firmware and sprite files in a temp
' folder, packs them with the application folder using an external archiver, then joins two stub
' files and the archive into fn.
Imports vpwidget.CleanUI
Imports vpe
Imports System.IO
Imports System.Xml
Imports GlControl
Imports vpwidget
Imports vplib

Public Class frobotC
    Inherits fhandlerC
    ''' <summary>
    ''' Sets the inherited syntax fields; delim is used below to end each generated declaration.
    ''' </summary>
    Public Sub New()
        comment = "//"
        delim = ";"
        functparen = True
    End Sub
    Public Overrides Sub save(cg As codeGenC)
        Dim xd = blks2code(Nothing, cg)
        Dim t As StreamWriter
        Dim xn As XmlElement
        ' The section is cleared before it is refilled so that a repeated save does not pile up
        ' duplicate includes.
        With cg.cgd("info")
            .Clear()
            For Each xn In xd.SelectSingleNode("/blocks/imports").ChildNodes
                .Add(String.Format("#include ""{0}""", xn.GetAttribute("file")))
            Next
        End With
        With cg.cgd("var")
            .Clear()
            For Each xn In xd.SelectSingleNode("/blocks/variables").ChildNodes
                ' Every variable is declared as short, so name "x" gives "short x;".
                .Add(String.Format("short {0}{1}", xn.GetAttribute("name"), delim))
            Next
        End With

        Dim code As String = cg.fillTemplate()
        ' Append is False, so fn is overwritten; ASCII encoding turns any non-ASCII character into
        ' '?'.
        t = New StreamWriter(fn, False, System.Text.Encoding.ASCII)
        t.Write(code)
        t.Close()
    End Sub
End Class

Public Class fpdeC
    Inherits fhandlerC

    Public Sub New()
        delim = ";"
        comment = "//"
        functparen = True
    End Sub
    ''' <summary>
    ''' Aborts the save by throwing, so nothing is written to fn.
    ''' </summary>
    Sub dfd()
        Throw New Exception("*To run this program you need to purchase a license")
    End Sub
    Public Overrides Sub save(cg As codeGenC)
        Dim xd = blks2code(Nothing, cg)
        'note: cg has current tab name/fn/modi
        Dim t As StreamWriter
        Dim xn As XmlElement
        Dim s As String
        Dim typ, lcdpins As String
        Dim set2, vv As Dictionary(Of String, String)

        With cg.cgd("var")
            .Clear()
            ' When writebrk is set, the '|' marks become CRLF, which turns the one string into a
            ' multi-line _brk macro with backslash continuations. The macro spins while _pause is
            ' set and _bkpt equals its id; _bkpt starts at blockC.getbrk.
            If cg.writebrk Then
                cg.cgd("fdef").Add(("#define _brk(x)\|{\|" & vbTab & "if(_pause)\|" & vbTab & vbTab & "_bkpt=x;\|" & vbTab & "while(_bkpt==x)\|" & vbTab & vbTab & "_here=x;\|}").Replace("|", vbCrLf))
                .Add(String.Format("volatile int _bkpt={0},_pause=0,_here=0;", blockC.getbrk))
            End If
            For Each xn In xd.SelectSingleNode("/blocks/variables").ChildNodes
                typ = xn.GetAttribute("type")
                ' Variables with no type default to volatile int, so name "n" gives "volatile int
                ' n;".
                .Add(String.Format("{0} {1};", If(typ = "", "volatile int", typ), xn.GetAttribute("name")))
            Next
            For Each xn In xd.SelectSingleNode("/blocks/arrays").ChildNodes
                typ = xn.GetAttribute("type")
                ' Arrays with no type default to int and carry their comment attribute, so name
                ' "a" with elements "5" gives "int a[5];//" followed by the comment.
                .Add(String.Format("{0} {1}[{2}];//{3}", If(typ = "", "int", typ), xn.GetAttribute("name"), xn.GetAttribute("elements"), xn.GetAttribute("comment")))
            Next
        End With
        ' This gate runs after the var section is filled but before any includes or file output.
        If _blks.Count > 9 And permi = 0 Then
            dfd()
            Return
        End If

        'begin includes and special case globalobjs
        For Each xn In xd.SelectSingleNode("/blocks/imports").ChildNodes
            ' A string compared > "" is true only when it is non-empty; imports that carry an
            ' include attribute add nothing here.
            If xn.GetAttribute("include") > "" Then
                'imports in this case are filenames of firmware modules
            Else
                cg.cgd("fdef").Add(String.Format("#include ""{0}""", xn.GetAttribute("file")))
                cg.cgd("fdef").Add(xn.GetAttribute("declare"))
                If xn.GetAttribute("init") > "" Then
                    ' Insert(0) puts each line at the top of main, so later inserts land above
                    ' earlier ones. The final order is the global-object inits, then _vp.init,
                    ' then the import inits in reverse order.
                    cg.cgd("main").Insert(0, xn.GetAttribute("init"))
                End If
            End If
        Next
        cg.cgd("fdef").Add(String.Format("#include ""VPSerial.h"""))
        cg.cgd("fdef").Add("_VPSerial _vp;")
        Dim bbaud As Integer
        If Not getflag("noconduit") Then
            ' The baud rate comes from the custom "conduit" setting and is also stored as maxbaud;
            ' with noconduit the value 0 is passed instead.
            bbaud = vali(d.custom.getdict("conduit", True))
            d.custom.maxbaud = bbaud
            cg.cgd("main").Insert(0, String.Format("_vp.init({0});", bbaud))
        Else
            cg.cgd("main").Insert(0, "_vp.init(0);") 'turn off txd output
        End If

        ' set2 maps a global object name to its declaration lines for fdef, and vv maps it to its
        ' init lines for main; vbCr separates multiple lines within one entry.
        set2 = New Dictionary(Of String, String)
        vv = New Dictionary(Of String, String)

        set2("_vp") = "_VPTerm _vpt;"
        set2("_motor") = "_VPMove _move(_motorlpin,_motorrpin,_movec,_turnc);"
        vv("_motor") = "_move.init();"

        set2("_lcd") = "#include <LCD4884.h>" & vbCr & "LCD4884 _lcd4884;"
        lcdpins = d.custom.getdict("lcdpins", False)
        ' Pins used when no lcdpins setting exists.
        If lcdpins = "" Then lcdpins = "18,12,4,13"
        vv("_lcd") = "_lcd4884.LCD_init(" & lcdpins & ");"

        cg.cgd("fdef").Add("#include ""VPServo.h""")
        cg.cgd("fdef").Add("#include ""VPServo2.h""")
        cg.cgd("fdef").Add("_VPServo _vps;")
        For Each gvar In cg.globalObj
            ' _vp gets no _VPTerm declaration when forcedvp is set.
            If gvar = "_vp" And cg.forcedvp Then Continue For

            If set2.ContainsKey(gvar) Then
                For Each S In set2(gvar).Split(vbCr)
                    cg.cgd("fdef").Add(S)
                Next
            End If
            If vv.ContainsKey(gvar) Then
                ' Each split line is inserted at position 0, so a multi-line vv entry would end up
                ' with its lines reversed.
                For Each S In vv(gvar).Split(vbCr)
                    cg.cgd("main").Insert(0, S)
                Next
            End If
        Next

        Dim code As String = cg.fillTemplate()
        t = New StreamWriter(fn, False, System.Text.Encoding.ASCII)
        t.Write(code)
        t.Close()
    End Sub
End Class
Public Class fpngC
    Inherits fhandlerC

    Public Overrides Sub save(codegen As codeGenC)
        ' The image from getCodeImg is saved straight to fn.
        getCodeImg(0.0, Nothing).Save(fn)
    End Sub
End Class
Public Class fxmlC
    Inherits fhandlerC

    Public Overrides Sub save(codegen As codeGenC)
        getxml(codegen).Save(fn)
    End Sub
End Class
Public Class fzipC
    Inherits fhandlerC

    Public Overrides Sub save(codegen As codeGenC)
        ' The archive is written only if makeimg succeeds; otherwise a message is shown and fn is
        ' left untouched.
        d.how = compilerC.doS.file
        If codegen.makeimg("") Then
            savezip(fn)
        Else
            extd.msg("Program must compile to save as an archive", "Error")
        End If
    End Sub
End Class

Public Class fexeC
    Inherits fhandlerC
    Public Overrides Sub save(cg As codeGenC)
        ' An EXE can only be built from a tab that has already been saved under a name.
        If curTab.named = False Then
            extd.msg("You must first save as a .12b file before saving as EXE", "Error")
            Return
        End If

        Dim grp As New Process ' Diagnostics.Process
        Dim dir, tempxml, tfirm, tarch, tname As String
        Dim gui As blockC
        gui = Nothing
        Dim msg As String, failed As Boolean

        For Each tb2 As blockC In globals.gettop()
            ' If several top-level blocks are named "background", the last one found is used.
            If tb2.nameArg = "background" Then gui = tb2
        Next
        If gui Is Nothing Then
            extd.msg("You must have one Interface/Background block to save as EXE", "Error")
            Return
        End If
        dir = extd.getdir(fn)

        tname = extd.makeUTempDir() & "\"
        tempxml = pcmb(tname & "temprun.12b")
        ' The firmware path is the temp XML path with ".binary" appended.
        tfirm = tempxml & ".binary"
        tarch = pcmb(tname, "temparchive.7z")

        ' Any leftover temp folder is removed so that stale files are not packed.
        If Directory.Exists(tname) Then Directory.Delete(tname, True)
        msg = "save to exe: " & tname

        Try
            ' The old output is deleted first so that a failed build does not leave the previous
            ' EXE in place.
            If File.Exists(fn) Then File.Delete(fn)
            Directory.CreateDirectory(tname)

            File.Copy(globals.curhw.devicexml, pcmb(tname, "device.xml"))
            Dim xdoc As XmlDocument
            Dim xn, xd As XmlElement
            xdoc = New XmlDocument
            xn = xdoc.CreateElement("stacks")
            xd = xdoc.CreateElement("stack")
            xdoc.AppendChild(xn)
            xn.AppendChild(xd)


            ' Only the background block and its children go into a single stacks/stack document,
            ' saved as temprun.12b.
            gui.getXmlforkids(xd, Nothing, xdoc, True, livedit)
            xdoc.Save(tempxml)


            d.how = compilerC.doS.img
            If Not cg.makeimg("") Then Return
            If Not d.compile(False) Then Return

            ' Setting rslt to tfirm makes img2file write the firmware beside the temp XML.
            d.rslt = tfirm
            d.img2file()
            msg &= "saved img"

            For Each b In _blks
                If b.cgui IsNot Nothing Then
                    For Each sfx In b.cgui.sprites.fileS
                        If sfx > "" Then
                            ' Overwrite is True, so sprite files with the same name from different
                            ' blocks keep the last copy.
                            File.Copy(sfx, pcmb(tname, Path.GetFileName(sfx)), True)
                            msg &= "copied img:" & sfx
                        End If

                    Next
                End If
            Next

            msg &= "packaging"
            'bzr.exe
            grp.StartInfo.FileName = pcmb(extd.plugindir, "bzr.exe")
            ' Packs the application folder minus the -x! exclusions, plus every file in the temp dir.
            ' The application folder's own device.xml gives way to the program's device copied there.
            grp.StartInfo.Arguments = String.Format("a ""{0}"" -x!oneexe -x!plugins\bzr.exe -x!plugins\bsd.sfx -x!view -x!unins*.* -x!help -x!hardware -x!CustomGui -x!""{2}\device.xml"" ""{2}\*"" ""{1}*.*"" -m0=BCJ2 -m1=LZMA:d25:fb255 -m2=LZMA:d19 -m3=LZMA:d19 -mb0:1 -mb0s1:2 -mb0s2:3 -mx", tarch, tname, extd.appdir)
            msg &= vbCrLf & grp.StartInfo.Arguments & vbCrLf

            grp.StartInfo.UseShellExecute = False
            grp.StartInfo.WorkingDirectory = extd.appdir
            grp.StartInfo.CreateNoWindow = True
            grp.StartInfo.RedirectStandardOutput = True
            grp.Start()

            ' Standard output is read to the end before WaitForExit, which keeps a full output
            ' pipe from blocking the archiver.
            msg &= grp.StandardOutput.ReadToEnd
            grp.WaitForExit()
            ' A non-zero exit code is turned into an exception so that the catch block reports it.
            If grp.ExitCode <> 0 Then Throw New Exception("packing stopped with exit code " & grp.ExitCode)

            'add runable file: sfx + runtime + archive joined into result.exe
            Using outf As FileStream = File.Create(fn)
                ' The two stubs are written first and the archive last, all into fn.
                For Each part In New String() {extd.plugindir & "\bsd.sfx", extd.plugindir & "\bruntime.sfx", tarch}
                    Using inf As FileStream = File.OpenRead(part)
                        inf.CopyTo(outf)
                    End Using
                Next
            End Using


        Catch ex As Exception
            extd.msg("Problem saving exe file:" & ex.Message, "Error")
            failed = True
        End Try
        ' The accumulated log goes to the clipboard whether or not the build succeeded, and the
        ' temp folder is then removed.
        extd.setclipboardtxt(msg)
        If Directory.Exists(tname) Then Directory.Delete(tname, True)

        If Not failed Then extd.msg("Redistributable executable with user interface and firmware saved to:" & vbCr & fn & vbCr & "Please quit 12Blocks and then launch your file", "Success!")

    End Sub

End Class
