' The start: main window, palette, program tab.
Public Class StartTests
    <Fact>
    Public Sub MainWindowOpensWithThePaletteOfTheLibrary()
        Dim library As New Xml.XmlDocument
        library.Load(IO.Path.Combine(extd.appdir, "cmd.xml"))
        App.run(Sub()
                    Assert.True(App.form.Visible)
                    Assert.NotNull(globals.curTab)
                    For Each n As Xml.XmlElement In library.SelectNodes("//tab//node")
                        Assert.NotNull(globals.mlib.find(n.GetAttribute("class")))
                    Next
                    Assert.Contains("control", globals.mlib.tabL.Keys)
                End Sub)
    End Sub
End Class
