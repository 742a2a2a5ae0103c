Imports vpwidget.globals
Imports vplib.Globals

Partial Public Class param
  Shared tbwired As Boolean
  Shared combo2 As ComboBox

  ''' <summary>
  ''' Draws the parameter's box at xs,y: a visual parameter draws itself; an expression draws its
  ''' text gaps and inner blocks; a plain value its text. The parameter being edited (ep) is
  ''' covered by the text box, so only its box is drawn.
  ''' </summary>
  Sub drawp(ByVal g As Graphics, ByVal ep As param)
    If vp IsNot Nothing AndAlso Not myBlock.islib Then
      vp.draw(g, xs, y)
      Return
    End If
    Dim br As Brush = If(drw IsNot Nothing AndAlso drw.drawPausedParams.Contains(Me), parameterBr, Brushes.White)
    If iblock IsNot Nothing AndAlso iblock.Count > 0 AndAlso dxl IsNot Nothing Then
      g.FillRectangle(br, xs, y, dx, height)
      g.DrawRectangle(Pens.Gray, xs, y, dx, height)
      For i As Int32 = 0 To iblock.Count - 1
        If i < ival.Count AndAlso 2 * i < dxl.Count Then g.DrawString(ival(i), bfont, Brushes.Black, dxl(2 * i), ymid - bfonth2)
        Dim b As blockC = iblock(i)
        If 2 * i + 1 < dxl.Count Then
          Dim bxs As Int32 = dxl(2 * i + 1), bys As Int32 = ymid - b.bLength \ 2
          b.bx = bxs - sheet.X : b.by = bys - sheet.Y
          b.draw(g, bxs, bys, False, ep, Nothing)
        End If
      Next
      If ival.Count > iblock.Count AndAlso dxl.Count > 0 Then g.DrawString(ival(iblock.Count), bfont, Brushes.Black, dxl(dxl.Count - 1), ymid - bfonth2)
      Return
    End If
    If type = "comment" Then
      g.DrawString(value, biufont, Brushes.Black, xs, yt)
      Return
    End If
    g.FillRectangle(br, xs, y, dx, height)
    g.DrawRectangle(Pens.Gray, xs, y, dx, height)
    If Me Is ep Then Return
    If type = "filenames" Then
      Dim yy As Int32 = y + 1
      For Each s As String In split(value, ",")
        If s = "" Then Continue For
        g.DrawString(s, biufont, Brushes.Black, xs, yy)
        yy += 18
      Next
    Else
      g.DrawString(value, bfont, Brushes.Black, xs, yt)
    End If
  End Sub

  ''' <summary>
  ''' Opens the sheet's text box over the parameter. In an expression the text gap under px is
  ''' edited (editparidx), otherwise the whole value.
  ''' </summary>
  Sub setuptb(ByVal v As String, ByVal px As Int32)
    Dim t As TextBox = CType(tb, TextBox)
    If Not tbwired Then
      tbwired = True
      t.BorderStyle = BorderStyle.FixedSingle
      AddHandler t.TextChanged, AddressOf sheet.TbChanged
      AddHandler t.Leave, AddressOf sheet.textboxGotEnter
    End If
    If t.Parent Is Nothing Then t.Parent = sheet
    t.Font = bfont
    Dim x As Int32 = xs
    editparidx = -1
    If iblock IsNot Nothing AndAlso dxl IsNot Nothing Then
      ' the gap whose boundaries hold px; gaps are the even entries of dxl
      editparidx = iblock.Count
      For n As Int32 = 0 To iblock.Count
        If 2 * n + 1 < dxl.Count AndAlso px <= dxl(2 * n + 1) Then editparidx = n : Exit For
      Next
      v = ival(editparidx)
      x = dxl(Math.Min(2 * editparidx, dxl.Count - 1))
    End If
    oldv = v
    t.Text = v
    t.Left = x
    t.Top = y
    t.Height = height
    t.Width = Math.Max(dx, extd.MeasureString(v, bfont).Width + 11)
    t.Visible = True
    t.BringToFront()
    t.Focus()
    t.SelectAll()
    sheet.doUrefresh("setuptb")
  End Sub

  ''' <summary>A drop-down list over the text box for enums with many names.</summary>
  Sub setupcombo2()
    setuptb(value, xs)
    If combo2 Is Nothing Then
      combo2 = New ComboBox
      combo2.DropDownStyle = ComboBoxStyle.DropDownList
      AddHandler combo2.SelectionChangeCommitted, AddressOf combo2done
    End If
    combo2.Parent = sheet
    combo2.Font = bfont
    combo2.Items.Clear()
    combo2.Items.AddRange(isenum.names)
    combo2.SelectedItem = value
    combo2.Left = tb.Left
    combo2.Top = tb.Top
    combo2.Width = Math.Max(tb.Width, 100)
    combo2.Visible = True
    combo2.BringToFront()
    combo2.Focus()
    combo2.DroppedDown = True
  End Sub
  Private Shared Sub combo2done(ByVal sender As Object, ByVal e As EventArgs)
    combo2.Visible = False
    If combo2.SelectedItem Is Nothing Then Return
    tb.Text = combo2.SelectedItem.ToString
    sheet.textboxGotEnter(Nothing, Nothing)
  End Sub

  Sub doparam(ByVal p As param, ByVal v As String, ByVal idx As Int32, ByVal a As Boolean, ByVal b As Boolean)
    action.doparam(p, v, idx, a, b)
  End Sub
End Class
