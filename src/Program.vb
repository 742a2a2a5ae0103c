''' <summary>
''' Start of the program. The command line decides: 2 ends at once (export done or file missing),
''' 1 runs a saved program alone (/run), 0 opens the editor.
''' </summary>
Module Program
    <STAThread()>
    Sub Main()
        ' Before the first touch of globals, whose initialiser already builds the sheet control.
        Application.EnableVisualStyles()
        ' /png and /xml read the program into the editor's window and draw it from there: that
        ' window is made and loaded (Form1_Load) first, then the export runs and the program ends.
        If Environment.GetCommandLineArgs().Any(Function(a) a.ToLower = "/png" OrElse a.ToLower = "/xml") Then
            globals.parseCommandLine({Environment.GetCommandLineArgs()(0)}, False)
            Using m As New main
                m.Show()
                globals.parseCommandLine(Environment.GetCommandLineArgs(), False)
            End Using
            Return
        End If
        Select Case globals.parseCommandLine(Environment.GetCommandLineArgs(), False)
            Case 2
                Return
            Case 1
                Application.Run(New singleexe)
            Case Else
                Application.Run(New main)
        End Select
    End Sub
End Module
