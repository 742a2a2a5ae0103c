' Tracks the files a sheet imports and the functions they and the sheet itself define, and keeps
' the caller blocks in the global _blks list in line with those definitions. update rebuilds the
' function table by re-importing the direct files, and addImport can append further files to
' fileL. updLocalFunc rebuilds the local definitions from the defining blocks. resolve looks a
' name up locally first and among imports second, and callercolor and updcolor use it to recolor
' callers. The updfunc and checkfunctions flags are raised here for other code, and refactor needs
' refactfunctions set beforehand.
Imports vpwidget.globals
Public Class importedC
    Public fileL As New List(Of importedFileC)
    Public importedFunctionsL As New Dictionary(Of String, importedFuncC)
    Public localCallerL As New List(Of blockC) 'callers in caller lib which are defined locally
    Public localDefD As New Dictionary(Of String, blockC)    'functions which are defined locally
    ''' <summary>
    ''' Raised whenever functions or local callers may have changed; nothing in this class sets it
    ''' back to False.
    ''' </summary>
    Public updfunc As Boolean
    Public checkfunctions As Boolean
    Public refactfunctions As blockC
    Public noparamfunc As New List(Of String)
    ''' <summary>
    ''' Applies an edited definition block to every block in _blks whose nameArg matches the name it
    ''' was registered under. Each match gets the new function name and exactly funcargs parameters.
    ''' </summary>
    Sub refactor()
        ' A fresh funInfoC is built from the block first, so funcname and funcargs below reflect
        ' its current contents.
        refactfunctions.funInfo = new blockC.funInfoC(refactfunctions)
        For Each kvp As KeyValuePair(Of String, blockC) In localDefD
            If kvp.Value Is refactfunctions Then
                For Each bc As blockC In _blks
                    If bc.nameArg = kvp.Key Then
                        Dim fs As blockC = kvp.Value
                        bc.nameArg = fs.funInfo.funcname
                        ' msg holds the name split at each "$", so "move$by" gives two parts.
                        bc.msg = bc.nameArg.Split("$"c)
                        Dim pcount As Integer = fs.funInfo.funcargs
                        If bc.bParam.Count < pcount Then 'add empty blocks if required...
                            For i As Integer = bc.bParam.Count To pcount - 1
                                bc.bParam.Add(New param(bc,"0"))
                            Next
                        ElseIf bc.bParam.Count > pcount Then
                            ' Example: with funcargs 3, a block with 5 parameters loses the last
                            ' two, and one with 1 parameter gains two "0" parameters above.
                            bc.bParam.RemoveRange(pcount,bc.bParam.Count-pcount)
                        End If
                    End If
                Next
            End If
        Next
        refactfunctions = Nothing
        checkfunctions = True
    End Sub
    Sub updcolor()
        Dim ob As blockC = Nothing

        For Each bc As blockC In _blks
            If bc.iscaller Then
                ' Reset for each caller, so an unresolved name does not inherit the previous
                ' caller's req.
                ob = Nothing
                bc.l.setcolor(callercolor(bc.nameArg, ob))
                If ob IsNot Nothing Then
                    bc.l.req = ob.l.req
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Because resolve tries local definitions first, they win over imports. The matched block
    ''' comes back through ob, and an unresolved name gives gray and leaves ob untouched.
    ''' </summary>
    Function callercolor(namearg As String, ByRef ob As blockC) As Color
        Dim res As resolveC = resolve(namearg)
        If res.b IsNot Nothing Then
            ob = res.b
            Return res.b.l.bcolor
        ElseIf res.imp IsNot Nothing Then
            ob = res.imp.caller
            Return res.imp.caller.l.bcolor
        Else
            Return Color.Gray 'couldn't resolve by local fn.
        End If
    End Function
    Structure resolveC
        Public b As blockC
        Public imp As importedFuncC
    End Structure
    Function resolve(namearg As String) As resolveC
        Dim res As resolveC
        res.imp=Nothing
        res.b = Nothing
        ' A miss leaves res.b Nothing, so at most one of b and imp is set, or neither.
        if not localDefD.TryGetValue(namearg, res.b) then importedFunctionsL.TryGetValue(namearg, res.imp) 
        Return res
    End Function
        

    ''' <summary>
    ''' A name can be listed twice when a local and an imported function share it.
    ''' </summary>
    Sub updnoparams()
        noparamfunc.Clear()
        For Each bc As blockC In localCallerL
            If bc.bParam.Count = 0 Then
                noparamfunc.Add(bc.nameArg)
            End If
        Next
        For Each f As importedFuncC In importedFunctionsL.Values
            If f.caller.bParam.Count = 0 Then
                noparamfunc.Add(f.caller.nameArg)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Every block with l.definef needs at least one parameter: the first holds the function name
    ''' and the optional second its parameter text. If a name is defined twice, the last block in
    ''' _blks order wins in localDefD, but localCallerL still gets a caller for each.
    ''' </summary>
    Sub updLocalFunc()
        Dim fl As Integer = localCallerL.Count
        localCallerL.Clear()
        localDefD.Clear()
        Dim upd As Boolean
        For Each bc As blockC In _blks
            If bc.l.definef Then
                bc.funInfo = new blockC.funInfoC(bc)
                Dim b As New blockC(-1)
                b.initcaller1(bc.bParam(0).value, If(bc.bParam.Count > 1, bc.bParam(1).value, ""), Color.Gray)
                localCallerL.Add(b)
                localDefD(b.nameArg) = bc
                upd = True
            End If
        Next
        importL.checkfunctions = False 'do now to avoid unnecessary repetitions
        ' The count check makes removing the last definition, which leaves upd False, still raise
        ' updfunc.
        If upd Or localCallerL.Count <> fl Then updfunc = True
    End Sub

    Sub add(b As importedFuncC)
        ' Keyed by caller name, so a later function with the same name replaces the earlier one.
        importedFunctionsL(b.caller.nameArg) = b
        updfunc = True
    End Sub
    Sub add(cc As importedFileC)
        fileL.Add(cc)
    End Sub
    Sub remove(cc As importedFileC)
        fileL.Remove(cc)
    End Sub
    ''' <summary>
    ''' Only files added as direct survive. Each is re-imported, then importL's files reload their
    ''' blocks from dir, and when red is set callers are recolored and the sheet refreshed. An
    ''' exception ends the remaining steps.
    ''' </summary>
    Sub update(red As Boolean, ByVal dir As String)
        Try
            importedFunctionsL.Clear()
            Dim fl As New List(Of importedFileC)
            fl.AddRange(fileL)
            fileL.Clear()
            'add direct files again
            For Each il As importedFileC In fl
                If il.direct Then fileL.Add(il)
            Next
            Dim i As Integer = 0
            ' Count is re-read on each pass, so files appended to fileL while importing are
            ' imported too.
            While Not (i = fileL.Count)
                fileL(i).doImport(Me, False)
                i += 1
            End While
            updfunc = True
            If importL Is Nothing Then Return

            For Each fc As importedFileC In importL.fileL
                fc.loadLineBlks(dir)
            Next
            If red Then
                updcolor()
                sheet.doUrefresh("import")
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public Sub clear()
        fileL.Clear()
    End Sub

    Function findFile(ByVal f As String) As importedFileC
        ' The "+" include marker is never part of abs_file, so it is stripped before comparing.
        If f.StartsWith("+") Then f = f.Substring(1)
        For Each ifc As importedFileC In fileL
            If ifc.abs_file = f Then Return ifc
        Next
        Return Nothing
    End Function
    Default WriteOnly Property filelist(ByVal base As String, dir As Boolean) As String
        Set(value As String) 'filelist in format  +var1.nxc,var3.nxc
          ' Each entry is in file*color*tab*options form. direct is assigned after parsing because
          ' init resets it to False. Entries without a relative path are skipped, and a path
          ' already listed is kept once.
          For Each v As String In value.Split(","c)
            Dim ci As New importedFileC()
            ci(base) = v
            ci.direct = dir
            If ci.relative_path(base)="" Then Continue For 'dont add non project files
            If findFile(ci.abs_file) Is Nothing Then fileL.Add(ci)
          Next
        End Set
    End Property
    ''' <summary>
    ''' Each entry is resolved against path. A file already listed, or equal to the current tab's
    ''' file, is skipped. A new file is added before it is imported, so imports that refer back to
    ''' it find it listed. An error affects only its own entry.
    ''' </summary>
    Sub addImport(ByVal v As String, path As String, dir As Boolean)
        For Each f As String In v.Split(","c)
            Try
                Dim ci As New importedFileC()
                ci.direct = dir
                ci(path) = f
                ' Needed because init, reached through the property set above, resets direct to
                ' False.
                ci.direct = dir 'incase already included
                If findFile(ci.abs_file) IsNot Nothing Then Continue For
                If ci.abs_file = curTab.file Then Continue For
                ci.bot = True 'bottom file
                fileL.Add(ci)
                ci.doImport(Me, dir) 'get functions
            Catch
            End Try
        Next
    End Sub
End Class
