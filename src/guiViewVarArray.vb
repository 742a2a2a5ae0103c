' Lets the user view and edit either the global variables or the global arrays in a grid,
' depending on isarray. readVars fills a DataTable from definedArrays or from UIcodeGen.varsAll
' and definedVars, and the grid is bound to it. CellBeginEdit records the old value and the cell
' position, and CellEndEdit uses them to add, rename, update or remove entries in those
' dictionaries. isarray must be set before load because it picks the columns, the source and the
' rules. arrayC and varc hold single entries and turn "type:comment" strings into fields.
Imports vpwidget
Imports VPLib
Imports System.Data
Public Class guiViewVarArray : Implements hform
    Public Event hclose() Implements hform.hclose

    ''' <summary>
    ''' The grid's data source, rebuilt from scratch by readVars on each load so earlier rows never
    ''' accumulate.
    ''' </summary>
    Dim varTable As DataTable
    ''' <summary>
    ''' Read by load, readVars, CellEndEdit and rm, so it has to be set before load runs.
    ''' </summary>
    Public isarray As Boolean
    Dim nr As Integer
    ''' <summary>
    ''' oldv, r and c are written by CellBeginEdit and read by CellEndEdit; removeB_Click also sets
    ''' r before calling rm.
    ''' </summary>
    Dim oldv As String
    ''' <summary>
    ''' rm removes grid row r, so r must point at the row whose name it is given.
    ''' </summary>
    Dim r, c As Integer
    Public Sub close() Implements hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements hform.load
        viewVar_Load(Nothing, Nothing)
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        UIcodeGen.quickMakeCG()
        close()
    End Sub
    Private Sub readVars()
        Dim k As String
        varTable = New DataTable("a")
        UIcodeGen.quickMakeCG()

        With varTable
            .Columns.Add("Name")
            ' The extra column shifts the other indexes: for arrays, cells 1, 2 and 3 are max,
            ' comment and type; for variables, cells 1 and 2 are comment and type, and CellEndEdit
            ' depends on this.
            If isarray Then

                .Columns.Add("Max Elements")
            End If
            .Columns.Add("Comment")
            .Columns.Add("Type")


        End With
        nr = 0

        If isarray Then

            For Each kvp As KeyValuePair(Of String, arrayC) In definedArrays
                varTable.Rows.Add(kvp.Key, kvp.Value.max, kvp.Value.comment, kvp.Value.type)
                nr += 1
            Next
        Else


            ' Only names in varsAll get rows; a name with no definedVars entry is shown with a
            ' blank comment and type.
            For Each k In UIcodeGen.varsAll
                If definedVars.ContainsKey(k) Then
                    With definedVars.Item(k)
                        varTable.Rows.Add(k, .comment, .type)
                    End With
                Else
                    varTable.Rows.Add(k, "", "")
                End If
                nr += 1
            Next

        End If


    End Sub


    Private Sub viewVar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "Edit Global Variables"
        Label1.Text = "This table lists all global variables used or defined in this program"
        Label2.Text = "You can change the name of a variable and your program will update.  You can only remove variables that you're not currently using."
        If isarray Then
            Me.Text = "Edit Global Arrays"
            Label1.Text = "This table lists all global arrays defined in this program"
            Label2.Text = "You can change the name of a array and the number of elements it contains.  "
        End If
        readVars()
        ' Bound after readVars so the grid sees the finished table.
        varV.DataSource = varTable


    End Sub

    Private Sub varV_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles varV.CellBeginEdit

        ' The value before editing. CellEndEdit uses it as the key to rename or remove. Under Mono an
        ' empty row's cell holds Nothing.
        oldv = Convert.ToString(varV.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)
        r = e.RowIndex
        c = e.ColumnIndex
    End Sub
    Private Sub varV_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles varV.CellEndEdit
        Try
            With varV
                If .SelectedCells.Count = 0 Then Exit Sub
                ' newval is the edited cell, while nam is always column 0, so they differ when a
                ' comment, type or max cell was edited.
                Dim newval = .Rows(r).Cells(c).Value.ToString()
                Dim nam = .Rows(r).Cells(0).Value.ToString()
                Dim an As arrayC

                Dim vc As varc
                Dim action As String

                ' Clearing the name deletes the entry stored under the value the cell held before
                ' the edit.
                If nam.Trim = "" Then
                    rm(oldv)

                    Exit Sub
                End If

                ' A name typed into a row that had none (the placeholder row) creates an entry. Under
                ' Mono that row is not at index nr: the grid puts an empty bound row before it.
                If c = 0 AndAlso oldv = "" Then
                    'new- messy
                    If c > 0 Then Exit Sub

                    action = "add"

                    nr += 1

                    If isarray Then
                        'this is to add, so just default to 10 for max #
                        an = New arrayC(newval, "10", "int:", True)
                        definedArrays(newval) = an
                    Else

                        vc = New varc(newval, "int:", True)
                        definedVars(newval) = vc
                    End If
                    ' Returns before the general update, so the new row's other cells are not
                    ' read.
                    Exit Sub

                End If
                If isarray Then
                    ' A rename moves the object to the new key, updates its name and then drops
                    ' the old key; on a clash the cell is restored and nothing changes.
                    If c = 0 And oldv <> nam Then
                        If definedArrays.ContainsKey(nam) Then
                            .Rows(r).Cells(0).Value = oldv
                            MessageBox2.Show("An array with that name already exists, can't rename")
                            Exit Sub
                        End If
                        definedArrays(nam) = definedArrays(oldv)
                        definedArrays(nam).name = nam
                        definedArrays.Remove(oldv)

                    End If
                    ' Every column is copied back from the row on any edit, so changing one cell
                    ' rewrites max, comment and type and marks the entry manual.
                    definedArrays(nam).max = vali(.Rows(r).Cells(1).Value.ToString)
                    definedArrays(nam).comment = .Rows(r).Cells(2).Value.ToString
                    definedArrays(nam).type = .Rows(r).Cells(3).Value.ToString
                    definedArrays(nam).manual = True
                Else
                    If c = 0 Then
                        ' Names that come only from varsAll have no entry to move, so the rename
                        ' is refused and the cell is restored.
                        If Not definedVars.ContainsKey(oldv) Then


                            .Rows(r).Cells(0).Value = oldv
                            MessageBox2.Show("Variable used in program, can't rename")

                            Exit Sub


                        End If
                        ' The clash check skips an unchanged name, so retyping the same name does
                        ' not raise the message.
                        If newval <> oldv AndAlso definedVars.ContainsKey(newval) Then
                            .Rows(r).Cells(0).Value = oldv
                            MessageBox2.Show("A variable with that name already exists, can't rename")
                            Exit Sub
                        End If
                        definedVars(newval) = definedVars(oldv)
                        definedVars(newval).name = newval
                        definedVars.Remove(oldv)

                    End If
                    ' Editing the comment or type of an undefined variable creates a varc for it,
                    ' which turns it into a defined entry.
                    If Not definedVars.ContainsKey(nam) Then

                        vc = New varc(nam, "int:", False)
                        definedVars(nam) = vc
                    End If
                    definedVars(nam).comment = .Rows(r).Cells(1).Value.ToString
                    definedVars(nam).type = .Rows(r).Cells(2).Value.ToString

                    definedVars(nam).manual = True


                End If
            End With
        Catch ex As Exception
            ' Any exception is reported through errmsg instead of escaping the grid's event
            ' handler.
            extd.errmsg(ex, "Problem editing variable/array", "")
        End Try

    End Sub
    ''' <summary>
    ''' Arrays are always removed; a variable is removed only if definedVars holds it, otherwise the
    ''' row stays and a message is shown.
    ''' </summary>
    Private Sub rm(ByVal n As String)

        If isarray Then
            definedArrays.Remove(n)
            varV.Rows.RemoveAt(r)
            nr -= 1
        ElseIf definedVars.ContainsKey(n) Then
            varV.Rows.RemoveAt(r)
            definedVars.Remove(n)
            nr -= 1


        Else
            MessageBox2.Show("Variable is used in your program- can't remove it here")

        End If
    End Sub
    Private Sub removeB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles removeB.Click
        With varV

            If .SelectedCells.Count = 0 Then Exit Sub
            ' The first selected cell picks the row, and rm then removes grid row r.
            r = .SelectedCells.Item(0).RowIndex

            ' The placeholder row has no entry to remove. Under Mono it is not at index nr (see CellEndEdit).
            If .Rows(r).IsNewRow Then Exit Sub
            rm(varV.Rows(r).Cells(0).Value.ToString)


        End With

    End Sub

    Public Sub focus() Implements hform.focus

    End Sub
End Class
''' <summary>
''' One global array: name, max element count, type and comment, plus whether it was entered by
''' hand.
''' </summary>
Public Class arrayC
    Public name, comment, type, str As String
    Public value() As Integer
    Public max As Integer
    Public manual As Boolean
    Public Sub New(ByVal na As String, ByVal m As String, ByVal t As String, ByVal ma As Boolean)
        init(na, m, t, ma)
    End Sub
    Sub init(ByVal na As String, ByVal m As String, ByVal t As String, ByVal ma As Boolean)
        ' Splits at the first colon, so "int:count" gives type "int" and comment "count"; with no
        ' colon the type is empty and the whole string is the comment.
        Dim l As Integer = t.IndexOf(":")
        If l > -1 Then
            Me.type = t.Substring(0, l)
            Me.comment = t.Substring(l + 1)
        Else
            Me.type = ""
            Me.comment = t
        End If
        Me.max = vali(m)
        Me.name = na
        manual = ma

    End Sub

    Public ReadOnly Property text() As String
        Get
            ' Manual entries include type and comment: name "a", max 10, type "int", comment ""
            ' gives "a[10]'int:"; other entries give "a[10]".
            Return String.Format(If(manual, "{0}[{1}]'{2}:{3}", "{0}[{1}]"), Me.name, Me.max, Me.type, Me.comment)
        End Get
    End Property
    ''' <summary>
    ''' Joins the text of every defined array with commas through joinc.
    ''' </summary>
    Public Shared ReadOnly Property list() As String
        Get
            Dim l As New List(Of String)
            Dim sl As arrayC
            For Each sl In definedArrays.Values
                l.Add(sl.text)
            Next
            Return vpwidget.globals.joinc(l, ",")
        End Get
    End Property

End Class
Public Class varc
    Public name, comment, type As String
    Public manual As Boolean
    ''' <summary>
    ''' "int x" splits into type "int" and name "x"; a single word becomes the name and leaves type
    ''' unset; three or more words keep only the first as the name.
    ''' </summary>
    Public Sub New(ByVal S As String, Optional ByVal man As Boolean = True)
        Dim ar() As String = S.Split(" "c)
        manual = man
        If ar.Length = 2 Then
            name = ar(1)
            type = ar(0)
        Else
            name = ar(0)
        End If

    End Sub

    ''' <summary>
    ''' Parses t the same way as arrayC.init, so "int:" gives type "int" and an empty comment.
    ''' </summary>
    Public Sub New(ByVal na As String, ByVal t As String, Optional ByVal man As Boolean = True)
        Dim l As Integer = t.IndexOf(":")

        If l > -1 Then
            Me.type = t.Substring(0, l)
            Me.comment = t.Substring(l + 1)
        Else
            Me.type = ""
            Me.comment = t
        End If
        manual = man
        name = na

    End Sub
    Public ReadOnly Property text() As String
        Get
            ' Unlike arrayC.text, the type and comment are always included, so "x" with type "int"
            ' and an empty comment gives "x'int:".
            Return String.Format("{0}'{1}:{2}", Me.name, Me.type, Me.comment)
        End Get
    End Property

End Class
