' Tests of the block-code patterns that turn a library block's code into a regular expression.
Public Class RegPatTests
    <Fact>
    Public Sub PlaceholdersBecomeGroupsAndRecordTheirNumbers()
        Dim mp As New List(Of Integer), nextc As New List(Of Char)
        Dim pat = globals.makeregpat(0, "set $1 to $2", mp, nextc)
        Assert.Equal({1, 2}, mp.ToArray())
        Dim m = Text.RegularExpressions.Regex.Match("set x to 5", pat)
        Assert.True(m.Success)
        Assert.Equal("x", m.Groups(1).Value)
        Assert.Equal("5", m.Groups(2).Value)
    End Sub
End Class
