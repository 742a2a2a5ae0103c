' Starts the program once, as its start code does (Program.Main with no file on the command line),
' on a UI thread of its own, and runs test code on that thread.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>
Public Module App
    Private ui As Threading.Thread
    Private ready As New Threading.ManualResetEvent(False)
    Public form As main

    Public Sub start()
        If ui IsNot Nothing Then Return
        ui = New Threading.Thread(Sub()
                                      Application.EnableVisualStyles()
                                      globals.parseCommandLine({"blocks.exe"}, False)
                                      form = New main
                                      AddHandler form.Shown, Sub() ready.Set()
                                      Application.Run(form)
                                  End Sub)
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.IsBackground = True
        ui.Start()
        If Not ready.WaitOne(120000) Then Throw New TimeoutException("the main window did not open")
    End Sub

    ''' <summary>Runs a on the program's UI thread; an exception there fails the test.</summary>
    Public Sub run(a As System.Action)
        start()
        Dim ex As Exception = Nothing
        form.Invoke(Sub()
                        Try
                            a()
                        Catch e As Exception
                            ex = e
                        End Try
                    End Sub)
        If ex IsNot Nothing Then Throw New Exception(ex.ToString(), ex)
    End Sub

    ''' <summary>Lets the window handle what is queued for ms milliseconds.</summary>
    Public Sub pump(Optional ms As Integer = 200)
        Dim t = Now.AddMilliseconds(ms)
        Do
            form.Invoke(Sub() Application.DoEvents())
            Threading.Thread.Sleep(20)
        Loop While Now < t
    End Sub

    ' Lets the window handle its events until cond holds, for ms milliseconds at most.
    Public Sub pumpUntil(cond As Func(Of Boolean), Optional ms As Integer = 5000)
        Dim t = Now.AddMilliseconds(ms)
        Dim ok As Boolean
        Do
            form.Invoke(Sub()
                            Application.DoEvents()
                            ok = cond()
                        End Sub)
            Threading.Thread.Sleep(20)
        Loop Until ok OrElse Now > t
    End Sub
End Module
