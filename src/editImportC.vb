Imports vplib

''' <summary>
''' The table rows, the list in varV.Tag and nr stay aligned: row i edits Tag item i, and the first
''' nr rows are existing files.
''' </summary>
Public Class editImportC
    Implements vpwidget.hform
    Public Event hclose() Implements vpwidget.hform.hclose
    Dim importTable As DataTable
    Dim nr As Integer ' number of non-auto inputs
    Dim r, c As Integer
    Dim oldf As importedFileC

    'makes the form close and removes it from formM's collection of forms
    Public Sub close() Implements vpwidget.hform.close
        MyBase.Close()
        RaiseEvent hclose()
    End Sub

    Public Sub load() Implements vpwidget.hform.load
        ' The handler uses neither sender nor e, so Nothing is passed for both.
        editImport_Load(Nothing, Nothing)
    End Sub

    Private Sub browseB_Click(sender As Object, e As EventArgs) Handles browseB.Click
        Dim ifile As importedFileC = browse()
        If ifile Is Nothing Then Return
        nr += 1
        ' The Option column is left empty, and the file is appended to the Tag list so its row
        ' index still matches.
        importTable.Rows.Add({ifile.ipath(curTab.dir), ifile.color, ifile.tab})

        CType(varV.Tag, List(Of importedFileC)).Add(ifile)
    End Sub
    Public Shared Function browse() As importedFileC
        Dim pf As String = vplib.Globals.getFile("12B Files(*.12b,*.h)|*.12b;*.h|Spin Files(*.spin)|*.spin|All Files(*.*)|*.*", False)

        If pf = "" Then Return Nothing
        curTab.changed()
        Dim newi As importedFileC = New importedFileC
        newi.init(True, curTab.dir, vpwidget.globals.extd.GetRelativePath(curTab.dir, pf), "red", "functions", "")
        newi.include = System.IO.Path.GetExtension(pf) = ".12b"
        importL.add(newi)
        importL.update(True, curTab.dir)
        Return newi
    End Function

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles OK_Button.Click
        mlib.updatePos()
        Me.close()
    End Sub

    Private Sub Cancel_Button_Click_1(sender As Object, e As EventArgs) Handles Cancel_Button.Click
        Me.close()
    End Sub

    Private Sub readImports()
        importTable = New DataTable("a")
        With importTable
            .Columns.Add("File")
            .Columns.Add("Color")
            .Columns.Add("Section")
            .Columns.Add("Option")
            nr = 0
            Dim l As New List(Of importedFileC)

            For Each f As importedFileC In importL.fileL
                ' Skipped files get no row, so row indexes do not match importL.fileL; the Tag
                ' list keeps the row-to-file mapping.
                If f.bot Then Continue For
                .Rows.Add({f.ipath(curTab.dir), f.color, f.tab, f.options})
                l.Add(f)
                nr += 1
            Next
            varV.Tag = l
        End With
    End Sub
    Private Sub editImport_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "Edit Imports"
        Label1.Text = "This table lists all imported/included files used in this program"
        Label2.Text = "You can change the fields and your program will update."

        readImports()
        varV.DataSource = importTable
    End Sub

    Private Sub editImport_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles varV.CellBeginEdit
        r = e.RowIndex
        c = e.ColumnIndex

        Dim l As List(Of importedFileC) = CType(varV.Tag, List(Of importedFileC))
        ' CellEndEdit edits the file captured here; a row past the end of the list gives Nothing.
        ' A row of the table is found there, as the grid may be sorted; the new row, not yet in the
        ' table, keeps its place at the end.
        Dim i As Integer = r
        Dim drv As DataRowView = TryCast(varV.Rows.Item(r).DataBoundItem, DataRowView)
        If drv IsNot Nothing AndAlso drv.Row.RowState <> DataRowState.Detached Then i = importTable.Rows.IndexOf(drv.Row)
        oldf = If(l.Count > i, l(i), Nothing)
        l = Nothing
    End Sub
    Private Sub editImport_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles varV.CellEndEdit
        ' Any exception ends the edit with a message, and importL.update is then skipped.
        Try
            With varV
                If .SelectedCells.Count = 0 Then Return
                r = e.RowIndex
                Dim ft As String = .Rows.Item(r).Cells.Item(0).Value.ToString
                Dim ifile As importedFileC
                ' Editing a row with no file in the Tag list (the new row) creates a new imported
                ' file. Under Mono that row is not at index nr: the grid puts an empty bound row before it.
                If oldf Is Nothing Then
                    nr += 1
                    ifile = New importedFileC
                    importL.add(ifile)
                    CType(varV.Tag, List(Of importedFileC)).Add(ifile)
                Else
                    ifile = oldf
                    If ifile Is Nothing Then Return
                End If
                ifile.init(True, curTab.dir, ft, .Rows.Item(r).Cells.Item(1).Value.ToString, .Rows.Item(r).Cells.Item(2).Value.ToString,
                           .Rows.Item(r).Cells.Item(3).Value.ToString)
            End With

            importL.update(True, curTab.dir)
        Catch ex As Exception
            extd.errmsg(ex, "Problem editing import")
        End Try
    End Sub

    Private Sub removeB_Click(sender As Object, e As EventArgs) Handles removeB.Click
        With varV
            If .SelectedCells.Count = 0 OrElse .SelectedCells.Item(0).RowIndex = nr Then Return
            Dim row As Integer = importTable.Rows.IndexOf(CType(.Rows.Item(.SelectedCells.Item(0).RowIndex).DataBoundItem, DataRowView).Row)
            ' The file is read before RemoveAt shifts the list.
            oldf = CType(varV.Tag, List(Of importedFileC)).Item(row)
            importTable.Rows.RemoveAt(row)
            CType(varV.Tag, List(Of importedFileC)).RemoveAt(row)
            importL.remove(oldf)
            nr -= 1
        End With

        importL.update(True, curTab.dir)
    End Sub

    Public Sub focus() Implements vpwidget.hform.focus

    End Sub
End Class
