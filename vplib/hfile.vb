Namespace vplib
    ''' <summary>
    ''' File open/save for the source editor. Shown with showdialog2, which calls load; the caller
    ''' waits until done and then reads fname ("" when cancelled). Text "Save File" makes it a save.
    ''' </summary>
    Public Class hfile
        Inherits Form
        Implements vpwidget.hform

        Public Event hclose() Implements vpwidget.hform.hclose
        Public mdir As String = ""
        Public filter As String = "All Files(*.*)|*.*"
        Public fname As String = ""
        Public loaded As Boolean
        Public done As Boolean

        Sub close() Implements vpwidget.hform.close
            MyBase.Close()
            done = True
            RaiseEvent hclose()
        End Sub

        ''' <summary>
        ''' The file dialog comes up from the caller's wait for done: showdialog2 listens for
        ''' hclose only after load has returned.
        ''' </summary>
        Sub load() Implements vpwidget.hform.load
            Dim t As New System.Windows.Forms.Timer With {.Interval = 1}
            AddHandler t.Tick, Sub()
                                   t.Dispose()
                                   fname = Globals.getFile(mdir, "", filter, Text = "Save File")
                                   close()
                               End Sub
            t.Start()
        End Sub

        Sub focus() Implements vpwidget.hform.focus
        End Sub
    End Class
End Namespace
