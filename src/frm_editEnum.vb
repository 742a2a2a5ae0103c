' A dialog edits an enumc held in a ListViewItem's Tag: loadf copies its names and values into a
' two-column DataTable bound to the grid, and OK writes the rows back into that same enumc and
' renames both it and the item. enumc converts to and from an "enum" XML element with comma-joined
' names and values. The constructor does not call loadf, so the grid stays empty until it runs.
Imports System.Windows.Forms
Imports System.Xml
Public Class editEnum
    Public Sub New(o As ListViewItem, t As String)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Text = t
        Me.obj = o
    End Sub

    Sub loadf()
        ' Tag is expected to hold an enumc; any other type fails the conversion.
        Dim et As enumc = obj.Tag

        l.Clear()
        l.Columns.Add("Name")
        l.Columns.Add("Value")

        For i As Integer = 0 To et.len - 1
            l.Rows.Add(et.names(i), et.values(i))
        Next

        dg.DataSource = l

        et = Nothing

        namet.Text = obj.Text
    End Sub

    Public obj As ListViewItem

    Dim l As New DataTable()

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        Me.DialogResult = Windows.Forms.DialogResult.OK

        ' ot is the same object as the Tag, so these edits change the item's enumc in place, and
        ' setting ot to Nothing only drops the local reference.
        Dim ot As enumc = (obj.Tag)
        ot.len = l.Rows.Count
        ' With zero rows, len minus one is -1, giving empty arrays.
        ReDim ot.values(ot.len - 1)
        ReDim ot.names(ot.len - 1)
        For i As Integer = 0 To ot.len - 1
            ot.values(i) = l.Rows(i).Item(1).ToString
            ot.names(i) = l.Rows(i).Item(0).ToString
        Next

        ot.name = namet.Text
        ot = Nothing

        obj.Text = namet.Text

        Me.Close()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


End Class

Public Class enumc
    Public name As String
    Public len As Integer
    Public names() As String
    Public values() As String

    ''' <summary>
    ''' Reading with a document builds a new element through createxmlnode, while assigning an
    ''' element loads this object from it.
    ''' </summary>
    Default Property xml(ByVal dom As XmlDocument) As XmlElement
        Get
            Return createxmlnode(dom)
        End Get
        Set(ByVal value As XmlElement)
            name = value.GetAttribute("name")

            names = value.GetAttribute("names").Split(",")
            ' len follows the names count, and values is sized to match.
            len = names.Length
            ReDim values(len - 1)
            Dim sp As String() = value.GetAttribute("values").Split(",")
            Dim cnt As Integer
            For Each val As String In sp
                If val.StartsWith("$") Then
                    ' A value starting with "$" is hexadecimal and is stored as decimal text, so
                    ' "$1F" becomes "31".
                    values(cnt) = Int32.Parse(val.Substring(1), Globalization.NumberStyles.HexNumber).ToString
                Else
                    values(cnt) = val
                End If
                cnt += 1
            Next
        End Set
    End Property

    Public Function createxmlnode(ByVal xdoc As XmlDocument) As XmlElement
        Dim x As XmlElement = xdoc.CreateElement("enum")
        Dim tmp1(len - 1) As String

        x.SetAttribute("name", name)


        For i As Integer = 0 To len - 1
            tmp1(i) = values(i).ToString
        Next
        x.SetAttribute("values", String.Join(",", tmp1))
        x.SetAttribute("names", String.Join(",", names))

        Return x
    End Function


End Class
