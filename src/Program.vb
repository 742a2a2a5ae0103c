''' <summary>
''' Start of the program. The command line decides: 2 ends at once (export done or file missing),
''' 1 runs a saved program alone (/run), 0 opens the editor.
''' </summary>
Module Program
    <STAThread()>
    Sub Main()
        ' Before the first touch of globals, whose initialiser already builds the sheet control.
        Application.EnableVisualStyles()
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
