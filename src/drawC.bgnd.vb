Partial Public Class drawC
    ''' <summary>
    ''' Rebuilds the background image: the palette (its blocks, then the tab buttons), the sheet's
    ''' blocks and the tab strip. Sets the drawing areas and clips from the sheet's size.
    ''' </summary>
    Public Sub updateBgnd()
        Dim s As sheetC = sheet
        If s Is Nothing Then Return
        drawr = New Rectangle(libx, 18, Math.Max(1, s.Width - libx), Math.Max(1, s.Height - 18))
        wsheetclip = drawr
        ' the palette's blocks show below its tab buttons
        libclip = New Rectangle(0, liby, libx, Math.Max(1, s.Height - liby))
        sheetlibclip = New Rectangle(0, 0, s.Width, s.Height)
        Using g As Graphics = Graphics.FromImage(gfxBgnd)
            g.Clear(Color.White)
            g.FillRectangle(Brushes.WhiteSmoke, 0, 0, libx, s.Height)
            g.SetClip(libclip)
            ' Imported (or defined) functions changed: their caller blocks join the palette first.
            If importL IsNot Nothing AndAlso importL.refactfunctions IsNot Nothing Then importL.refactor()
            If importL IsNot Nothing AndAlso importL.checkfunctions Then importL.updLocalFunc() : importL.updcolor()
            If importL IsNot Nothing AndAlso (importL.updfunc OrElse curhw.hwImportL.updfunc) Then mlib.updCallerBlocks()
            If mlib.curblocks IsNot Nothing Then
                For Each b As blockC In mlib.curblocks
                    If b.hideFromLib OrElse b.rmFromLib Then Continue For
                    b.draw(g, 0, s.libScrollY)
                Next
            End If
            g.ResetClip()
            mlib.drawdevl(g)
            If mlib.buttonL IsNot Nothing Then
                For Each t In mlib.buttonL
                    mlib.drawbutton(g, t, If(t.name = mlib.curTab, 1, 0))
                Next
            End If
            g.SetClip(wsheetclip)
            drag.drawbgnd(g)
            g.ResetClip()
            g.DrawLine(Pens.Gray, libx, 0, libx, s.Height)
            tabC.draw(g)
        End Using
    End Sub
End Class
