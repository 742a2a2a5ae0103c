''' <summary>
''' Saves the program to the file named by fn. It renders all stacks, fills the codegen template,
''' and writes a hardware header line and an optional web line before the body, as UTF-16 text.
''' </summary>
Public Class fspinC
    Inherits fhandlerC
    Dim dom As New Xml.XmlDocument
    Public Overrides Sub save(ByVal codegen As codeGenC)
        blks2code(Nothing, codegen)
        Dim body As String = codegen.fillTemplate()
        Using sw As New IO.StreamWriter(fn, False, System.Text.Encoding.Unicode)
            sw.WriteLine("'**hardware={0}**'", globals.curhw.cfg())
            If globals.curTab.web IsNot Nothing Then
                sw.WriteLine("'**v={0}**'", globals.curTab.web.ss)
            End If
            sw.Write(body)
        End Using
    End Sub

End Class
