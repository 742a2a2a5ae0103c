Public Class importedFuncC
Public req As String 'skype for example
Public objnamepar As String    'local name for func.
Public name As String   'function name
Public par As String    'parameter string passed on from definition
Public tab As String 'tab-string woth . as last char
Public tstr As String 'text for tab-menu
Public file As String 'filename to include
Public col As Color = Color.Red 'color if named
Public caller As blockC

    ''' <summary>
    ''' Always returns True. The caller has index -1 because there is no definition block.
    ''' </summary>
    Function init(_objnamepar As String, _name As String, _par As String, _tab As String, _tstr As String, _req As String, _fullfile As String, _color As String) As Boolean
        objnamepar = _objnamepar
        file = _fullfile
        name = _name
        par = _par
        req = _req
        tab = _tab
        tstr = _tstr
        ' Nothing and "" both fail this test, so col stays red.
        If _color > "" Then col = Color.FromName(_color)
        caller = New blockC(-1) 'no definition but the caller block. i=-1
        caller.initcaller1(_name, _par, col)
        If req > "" Then caller.l.req = req
        Return True
    End Function

End Class
