Imports System.Xml

''' <summary>
''' One undo step: the sheet's blocks as XML before and after the step. The first change after a
''' milestone takes the "before" picture; setmilestone closes the step with the "after" picture.
''' </summary>
Public Class action
    Public before As XmlElement, after As XmlElement
    Public blk As blockC
    Shared hist As New List(Of action)
    Shared pending As XmlElement
    Shared sdom As New XmlDocument

    ' the sheet's blocks as <many><chain>..</chain></many>, with their own positions
    Shared Function snapshot() As XmlElement
        Dim many As XmlElement = sdom.CreateElement("many")
        For Each t As blockC In gettop()
            Dim ch As XmlElement = sdom.CreateElement("chain")
            many.AppendChild(ch)
            t.getXmlforkids(ch, Nothing, sdom, True, False)
            If t.collapsed Then ch.SetAttribute("collapsed", "1")
        Next
        ' a breakpoint is no part of a block's xml: the picture lists the ids of the blocks that have one
        many.SetAttribute("brk", String.Join(",", _blks.Where(Function(b) b.breakpoint).Select(Function(b) b.id)))
        Return many
    End Function
    ' called before a change: keeps the picture of the sheet before it
    Shared Sub begin()
        If pending Is Nothing AndAlso _blks IsNot Nothing Then pending = snapshot()
    End Sub
    Shared Sub restore(x As XmlElement)
        For Each b As blockC In _blks
            If b.cgui IsNot Nothing Then b.cgui.deactivate()
        Next
        _blks.Clear()
        selected.Clear()
        drag.clear()
        For Each c As XmlElement In x.ChildNodes
            ' the pictures hold the positions as saved ("pos" is x - libx), so they come back at libx
            Dim b As blockC = sheet.pastechain(False, New Point(libx, 0), c)
            If b IsNot Nothing AndAlso c.GetAttribute("collapsed") = "1" Then b.collapsed = False : b.collapse()
        Next
        For Each b As blockC In _blks
            b.breakpoint = x.GetAttribute("brk").Split(","c).Contains(CStr(b.id))
        Next
        For Each g As GUIBase.gui In New blksgui
            g.activate()
        Next
        curTab.changed()
        drw.stalebgnd = True
    End Sub

    Public Shared Sub setmilestone()
        If pending Is Nothing Then Return
        Dim a As New action
        a.before = pending
        a.after = snapshot()
        pending = Nothing
        ' a new step drops the steps that were undone
        If undopos + 1 < hist.Count Then hist.RemoveRange(undopos + 1, hist.Count - undopos - 1)
        hist.Add(a)
        undopos = hist.Count - 1
    End Sub
    Public Shared Sub clear()
        hist = New List(Of action)
        pending = Nothing
        undopos = -1
    End Sub
    Public Shared Sub switchto(h As List(Of action), pos As Integer)
        hist = h
        undopos = pos
        pending = Nothing
    End Sub
    Public Shared Sub switchfrom(ByRef h As List(Of action), ByRef pos As Integer)
        setmilestone()
        h = hist
        pos = undopos
    End Sub
    Public Shared Sub undo(refresh As Boolean)
        setmilestone()
        If undopos < 0 OrElse undopos >= hist.Count Then Return
        ' redo gives back the sheet as it is now, with the changes made since the step without a step of their own
        hist(undopos).after = snapshot()
        restore(hist(undopos).before)
        undopos -= 1
        If refresh Then sheet.doUrefresh("undo")
    End Sub
    Public Shared Sub redo(refresh As Boolean)
        setmilestone()
        If undopos + 1 >= hist.Count Then Return
        undopos += 1
        restore(hist(undopos).after)
        If refresh Then sheet.doUrefresh("redo")
    End Sub

    ' closes the step when ms is set
    Public Function finish(Optional ms As Boolean = False, Optional anim As Boolean = False) As action
        drw.stalebgnd = True
        If ms Then setmilestone()
        Return Me
    End Function
    Public Shared Function newAttach(b As blockC) As action
        begin()
        Dim a As New action
        a.blk = b
        Return a
    End Function
    Public Function detach(one As Boolean, one2 As Boolean, l As List(Of blockC)) As action
        detach2(blk, one, one2, l)
        Return Me
    End Function

    ' takes b (and, unless one, the blocks after it) out of where it is attached
    Public Shared Function detach2(b As blockC, one As Boolean, one2 As Boolean, blks As List(Of blockC)) As blockC
        begin()
        Dim nx As blockC = b.nB(0)
        If b.prevB IsNot Nothing Then
            Dim p As blockC = b.prevB, a As Integer = b.attachedwhere()
            If one AndAlso nx IsNot Nothing AndAlso a > -1 Then
                b.nB(0) = Nothing
                nx.prevB = p
                p.nB(a) = nx
            Else
                b.unlinkPrev()
            End If
            b.prevB = Nothing
        ElseIf b.myContainer IsNot Nothing Then
            Dim c As blockC = b.myContainer
            For Each p As param In c.bParam
                If p.iblock IsNot Nothing AndAlso p.iblock.Contains(b) Then p.rmblock(b) : Exit For
            Next
            Dim i As Integer = Array.IndexOf(c.nB, b)
            If i > 0 Then c.nB(i) = Nothing
            b.myContainer = Nothing
        ElseIf one AndAlso nx IsNot Nothing Then
            b.nB(0) = Nothing
            nx.prevB = Nothing
        End If
        If blks IsNot Nothing Then
            For Each x As blockC In b.getallL()
                blks.Remove(x)
            Next
        End If
        Return b
    End Function

    Public Shared Sub move(b As blockC, animate As Boolean)
        begin()
        If animate AndAlso b.sd <> b.loc Then
            b.loc1 = b.sd
            b.loc2 = b.loc
            sheet.aNimate(b.asList)
        End If
    End Sub
    ' into a parameter: the block goes after the parameter's last inner block
    Public Shared Sub insertb(b As blockC, p As param)
        begin()
        p.insertblock(If(p.iblock Is Nothing, 0, p.iblock.Count * 2), b)
        b.prevB = Nothing
    End Sub
    ' into slot kid of target (0 follower, 1.. children, -1 above target, 300 a background block)
    Public Shared Sub insertb(b As blockC, target As blockC, kid As Integer)
        If target Is Nothing Then Return
        begin()
        Dim t As blockC = b.tail
        If kid = 300 Then
            target.addkidtoBackground(b)
        ElseIf kid = -1 Then
            t.nB(0) = target
            target.prevB = t
            b.raise()
        Else
            target.addkid(kid)
            Dim old As blockC = target.nB(kid)
            target.nB(kid) = Nothing
            target.addchild(kid, b)
            If old IsNot Nothing AndAlso old IsNot b Then
                t.nB(0) = old
                old.prevB = t
            End If
        End If
        b.functch()
    End Sub
    Public Shared Sub attachblock(b As blockC, parent As blockC, attachP As Integer, startp As Point, endp As Point)
        begin()
        If Not _blks.Contains(b) Then blksadd(b)
        b.loc = endp
        b.loc1 = startp
        b.loc2 = endp
        sheet.aNimate(b.asList)
        If parent IsNot Nothing Then insertb(b, parent, attachP)
        setmilestone()
    End Sub
    Public Shared Sub attachblock2(b As blockC, cur As blockC)
        begin()
        detach2(b, False, False, Nothing)
        b.loc = New Point(cur.bx, cur.by + cur.bLength)
        insertb(b, cur, 0)
    End Sub
    Public Shared Function createmoveattach(x As XmlElement, p1 As Point, p2 As Point) As blockC
        begin()
        Dim b As blockC = sheet.paste(False, New Point(0, 0), x)
        b.loc = p2
        b.loc1 = p1
        b.loc2 = p2
        sheet.aNimate(b.asList)
        Return b
    End Function
    Public Shared Sub expand(b As blockC, v As Boolean, anim As Boolean)
        begin()
        If v Then b.expand() Else b.collapse()
    End Sub
    Public Shared Sub doparam(p As param, v As String, idx As Integer, userAct As Boolean, b As Boolean)
        begin()
        If idx >= 0 AndAlso p.iblock IsNot Nothing AndAlso idx < p.ival.Count Then
            p.ival(idx) = v
        Else
            p.setcode(Nothing, v, userAct)
        End If
        setmilestone()
    End Sub
    ' the plus/minus buttons of "if $ else" (isif) and "switch $"
    Public Shared Function doclickif(b As blockC, s As String, isif As Boolean) As Boolean
        begin()
        If s = "+" Then
            b.addparam()
            If Not isif Then b.addkid(b.nkids + 1)
        Else
            Dim minp As Integer = If(isif, 1, 2)
            If b.bParam.Count <= minp Then Return False
            ' the slot that goes away is the last elseif/case body; it must be empty
            Dim k As Integer = If(isif, b.nkids - 1, b.nkids)
            If k < 1 OrElse b.nB(k) IsNot Nothing Then Return False
            b.bParam.RemoveAt(b.bParam.Count - 1)
            If isif Then b.nB(k) = b.nB(k + 1)
            b.nkids -= 1
            ReDim Preserve b.nB(b.nkids), b.childy(b.nkids + 1), b.childw(b.nkids + 2)
        End If
        setmilestone()
        sheet.dorefresh("ifcase", False)
        Return True
    End Function
End Class

''' <summary>Adding or removing blocks: b is the first block added, bl all of them.</summary>
Public Class addblockAct
    Inherits action
    Public b As blockC
    Public bl As New List(Of blockC)

    ' x is a <many> of <chain>s or a single <chain>; positions are moved by p - off
    Public Function addblock(x As XmlElement, off As Point, p As Point) As addblockAct
        begin()
        Dim pt As New Point(p.X - off.X, p.Y - off.Y)
        Dim chains As New List(Of XmlElement)
        If x.Name = "chain" Then
            chains.Add(x)
        Else
            For Each c As XmlNode In x.ChildNodes
                If TypeOf c Is XmlElement Then chains.Add(c)
            Next
        End If
        For Each c As XmlElement In chains
            Dim nb As blockC = sheet.pastechain(True, pt, c)
            If nb Is Nothing Then Continue For
            nb.sd = nb.loc
            If c.GetAttribute("collapsed") = "1" Then nb.collapsed = False : nb.collapse()
            bl.Add(nb)
            If b Is Nothing Then b = nb
        Next
        Return Me
    End Function
    Public Function rmb(l As List(Of blockC), a As Object, c As Object) As addblockAct
        begin()
        bl.AddRange(l)
        For Each x As blockC In New List(Of blockC)(l)
            For Each y As blockC In x.getallL()
                If y.cgui IsNot Nothing Then y.cgui.deactivate()
                blksremove(y)
                selected.Remove(y)
            Next
        Next
        If bl.Count > 0 Then b = bl(0)
        Return Me
    End Function
End Class
