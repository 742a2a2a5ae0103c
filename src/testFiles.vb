' Each run reloads a saved .12b project and regenerates it into a temporary folder. It checks the
' regenerated lines against the saved lines after the OBJ marker, then compiles and waits for the
' result. A failure in any step is an exception, which dotest turns into a status line and False.
Imports System.Threading
Imports System.IO
''' <summary>
''' Regression test over every .12b project found under autotestFC.autotestdir's files folder:
''' reload, regenerate, compare with the saved file, then compile.
''' </summary>
Public Class testFiles
    Inherits test

    ''' <summary>
    ''' Shared, and cleared by each constructor before refilling, so it holds only the latest scan.
    ''' </summary>
    Public Shared fnL As New List(Of String)
    Private tmpdir As String
    Public Shared f1(), f2() As String
    Private pl As New List(Of String)

    Public Sub New()
        fnL.Clear()
        dodir(autotestFC.autotestdir & "\files")
        tmpdir = extd.makeUTempDir()

    End Sub

    Public Overrides Function dotest(ByVal f As String) As Boolean
        Try
            files.load12b(True, True, f, Path.GetDirectoryName(f), False, False, True)
            sheet.dorefresh("auto", True)
            Dim cfn = pcmb(tmpdir, Path.GetFileName(f))

            codeGenC.save12b(cfn, Path.GetDirectoryName(f))
            compareFile(f, cfn)
            mm.doCmd("Compile")
            ' Pumps events and checks 51 times at 100 ms, about 5 seconds; a compile still pending
            ' after that also fails as bad compile.
            For n = 0 To 50
                extd.doevent()
                Thread.Sleep(100)
                If extd.stresult <> stresults.pending Then
                    Exit For
                End If
            Next
            If extd.stresult <> stresults.ok Then
                Throw New Exception("bad compile")
            End If
            tabC.closet()
            Return True
        Catch ex As Exception
            newStatus(String.Format("Problem with:{0} :{1}", f, ex.Message))
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Depth first: files from subfolders are added before the folder's own files.
    ''' </summary>
    Private Sub dodir(ByVal d As String)
        Dim di As New DirectoryInfo(d)
        For Each i In di.GetDirectories()
            dodir(i.FullName)
        Next

        Dim diinfo As New DirectoryInfo(d)
        For Each fInfo In diinfo.GetFiles("*.12b")
            fnL.Add(fInfo.FullName)
        Next
    End Sub

    ''' <summary>
    ''' Returns the index after the first line exactly equal to OBJ, so OBJ at index 1 starts the
    ''' comparison at 2.
    ''' </summary>
    Private Function findobj(ByVal l() As String) As Integer
        For n = 0 To l.Length - 1
            If l(n) = "OBJ" Then
                Return n + 1
            End If
        Next
        Throw New Exception("OBJ not found")
    End Function

    Private Sub compareFile(ByVal f As String, ByVal afn As String)
        f1 = File.ReadAllLines(f)
        f2 = File.ReadAllLines(afn)


        Dim n1 = findobj(f1)
        Dim n2 = findobj(f2)
        Dim [case], wc As Integer
        ' n walks the saved file and n2 the regenerated one; the branches below shift either
        ' cursor so inserted or dropped lines can be passed over.
        For n = n1 To f1.Length - 1
            If n2 = f2.Length Then
                Throw New Exception("New file too long")
            End If

            Dim ln1, ln2 As String
            ln1 = f1(n).Trim
            ln2 = f2(n2).Trim
            Dim c1, c2 As Boolean
            If ln1 = "CON" Then
                c1 = True
            End If
            If ln2 = "CON" Then
                c2 = True
            End If
            If ln1 = ln2 Then
            ElseIf ln1.Replace(" ", "") = ln2.Replace(" ", "") Then
                wc += 1
            ElseIf ln1.ToLower = ln2.ToLower Then
                [case] += 1
            ElseIf ln2 = "{" Then
                n2 += 1
            ElseIf f2(n2 + 1) = "}" Then
                n2 += 1
            ElseIf ln1.StartsWith("char _data") Then
            ElseIf ln1.StartsWith("_lcd4884.LCD_Bitmap(_data") Then
            ElseIf ln1.StartsWith("_lcd.bmp(_data") Then
            ElseIf ln1 = "" Then
                ' A blank saved line holds n2 in place, so the same regenerated line meets the
                ' next saved line.
                n2 -= 1
            ElseIf ln2 = "" Then
                n -= 1
            ElseIf ln1 = "pub _cond(a,b,c)" And ln2 = "pub _cond(_a,_b,_c)" Then
                ' With the loop steps, both cursors move 9, passing the rest of each _cond block.
                n += 8
                n2 += 8
            ElseIf ln1 = "pub _cond(_a,_b,_c)" And ln2 = "{<skip/>}" Then
                ' Ten saved lines are matched by the single {<skip/>} line.
                n += 9
            ElseIf ln1.StartsWith("{showvars:") AndAlso ln2.StartsWith("{showvars:") Then
            ElseIf ln1.StartsWith("{values") Then
            ElseIf ln1.StartsWith("{terminal") Then
            Else

                Throw New Exception("Mismatch line" & n & ":" & ln1 & "<>" & ln2)
            End If
            n2 += 1
        Next
        ' Regenerated lines left over once the saved file is exhausted fail the test, all but one:
        ' the regenerated file ends with an empty line that the saved one lacks.
        If f2.Length - 1 > n2 Then
            Throw New Exception("New file too short")
        End If
    End Sub

   
End Class
